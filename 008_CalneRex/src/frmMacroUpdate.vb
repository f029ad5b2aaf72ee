' Merges a shipped macro database update into the user's macro database; both are XML DataSets
' with tbCategory, tbSubCategory, tbMacro and tbProfile tables. The Load handler locates and reads
' both files, sizes the progress bar and calls UpdateCategory. UpdateCategory removes obsolete
' locked entries, then walks the categories and calls UpdateSubCategory recursively down each
' subcategory tree. Each matched subcategory calls UpdateMacros, which uses DeleteMacros before
' copying macros and profiles. Rows are matched across the two files by their UKey value, and only
' rows with Locked set are added, replaced or removed. Any step that fails sets the shared Fehler
' flag, which chooses the final message.
Imports System.IO

Public Class frmMacroUpdate
    ''' <summary>
    ''' Set by the update methods when a step fails. Load reads it after UpdateCategory to choose
    ''' between the success and failure message, and to skip recording the update date.
    ''' </summary>
    Dim Fehler As Boolean = False
    ''' <summary>
    ''' Maximum of ProgressBar1, computed in Load. UpdateSubCategory stops advancing the bar once it
    ''' reaches this value.
    ''' </summary>
    Dim Anz As Integer
    Dim PBarStep As Double
    Dim Zähler As Integer = 0

    ''' <summary>
    ''' dsMacro holds the user's database and is the only one modified and written back; dsMacroNew
    ''' holds the update file and is only read.
    ''' </summary>
    Dim dsMacro, dsMacroNew As DataSet
    ''' <summary>
    ''' Message texts shown by the MsgBox calls throughout the update.
    ''' </summary>
    Dim txDbnotFound As String = "Datenbankdatei nicht gefunden!"
    Dim txMacromanager As String = "CALDATEC-MBA Makro-Manager"
    Dim txDbUpdateNotFound As String = "Datenbankdatei für Update nicht gefunden!"
    Dim txUpdateComplete As String = "Update der Makromanager-Datenbank erfolgreich abgeschlossen"
    Dim txUpdateError As String = "Update der Makromanager-Datenbank wurde mit Fehler abgebrochen"
    Dim txUpdateErrorDb As String = "Fehler beim Update der Makromanager-Datenbank"
    Dim txDbError As String = "Datenbankfehler!"

    Private Sub frmMacroUpdate_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        dsMacro = New DataSet("dsMacro")
        dsMacroNew = New DataSet("dsMacroNew")
        Dim MacroDbPath As String = ""
        Dim NewMacroPath As String = ""

        ' The form is shown before the long synchronous update so that the progress bar is visible
        ' while Load is still running.
        Me.Show()
        Me.BringToFront()
        Me.Cursor = Cursors.WaitCursor

        ' A path stored under xmlpath wins; an empty result falls back to Macros.xml under the
        ' common application data folder. The resolved path is then saved as dbpath, creating the
        ' registry key first when it does not exist.
        MacroDbPath = read_value(RegistryRoot.CurrentUser, "Software\CALDATEC\Macros\xmlpath")
        If MacroDbPath = "" Then MacroDbPath = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & "\CALDATEC\Database\Macros.xml"
        If IO.File.Exists(MacroDbPath) Then
            If Not (Microsoft.Win32.Registry.CurrentUser.OpenSubKey("Software\CALDATEC\Macros") Is Nothing) Then
                set_Key_Value(RegistryRoot.CurrentUser, "Software\CALDATEC\Macros\dbpath", MacroDbPath)
            Else
                create_Sub_Key(RegistryRoot.CurrentUser, "Software\CALDATEC\Macros")
                set_Key_Value(RegistryRoot.CurrentUser, "Software\CALDATEC\Macros\dbpath", MacroDbPath)
            End If
        Else
            ' Only a message is shown here and execution continues; the later ReadXml then throws
            ' and is reported by the Catch block.
            MsgBox(txDbnotFound, MsgBoxStyle.Critical, txMacromanager)
        End If

        NewMacroPath = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & "\CALDATEC\MacrosUpdate.xml"
        ' As with the main database, a missing update file is only reported here, and ReadXml
        ' below throws into the Catch.
        If Not IO.File.Exists(NewMacroPath) Then MsgBox(txDbUpdateNotFound, MsgBoxStyle.Critical, txMacromanager)

        Try
            dsMacro.ReadXml(MacroDbPath)
            dsMacroNew.ReadXml(NewMacroPath)

            Dim anzCat As Long = dsMacroNew.Tables("tbCategory").Rows.Count
            Dim anzSubCat As Long = dsMacroNew.Tables("tbSubCategory").Rows.Count
            ' The progress maximum is categories times 15 times subcategories from the update
            ' file; for example, 4 categories and 10 subcategories give 600.
            Anz = anzCat * 15 * anzSubCat
            PBarStep = 1 / anzCat

            ProgressBar1.Minimum = 0
            ProgressBar1.Maximum = Anz

            ' All merging happens in memory on dsMacro; nothing is written to disk until this call
            ' returns.
            UpdateCategory()

            ' The merged data is written back with its schema even when Fehler was set, so a
            ' partial merge is still saved. An exception thrown before this point skips the write.
            dsMacro.WriteXml(MacroDbPath, XmlWriteMode.WriteSchema)

            If Not Fehler Then
                ' Records the date of a successful update as day.month.year text.
                set_Key_Value(RegistryRoot.CurrentUser, "Software\CALDATEC\Macros\LastDbUpdate", Format(Now, "dd.MM.yyyy"))
                MsgBox(txUpdateComplete, MsgBoxStyle.Information + MsgBoxStyle.SystemModal, txMacromanager)
            Else
                MsgBox(txUpdateError, MsgBoxStyle.Critical + MsgBoxStyle.SystemModal, txMacromanager)
            End If
        Catch ex As Exception
            Me.Hide()
            MsgBox(txUpdateError, MsgBoxStyle.Critical + MsgBoxStyle.SystemModal, txMacromanager)
        End Try
        ' Load always ends by closing the form, whether or not the update succeeded.
        Me.Close()
    End Sub

    ''' <summary>
    ''' Subcategories are pruned before categories so that a category emptied by the first pass can
    ''' be deleted in the second. Missing categories are added before the refresh pass so that every
    ''' locked update category finds a partner there.
    ''' </summary>
    Private Sub UpdateCategory()
        Dim i As Integer = 0
        Dim index As Integer = 0
        Dim UKey As String = ""
        Dim OldUKey As String = ""
        Dim Lock As Boolean = False
        Dim OldLock As Boolean = False
        Dim strMessage As String = ""
        Dim UpdateOldID As Integer = 0
        Dim UpdateNewID As Integer = 0
        Dim newID As System.Int64
        Dim gefunden As Boolean = False
        Dim zeilen(), ZeileZuLoeschen(), Zeile, ZeileNew, zeileneu As DataRow
        Dim LöschDb As ArrayList
        Dim LöschID As Integer

        Try
            ' Pass 1: a locked subcategory whose UKey is absent from the update is obsolete.
            If dsMacro.Tables("tbSubCategory").Rows.Count > 0 Then
                LöschDb = New ArrayList
                For i = 0 To dsMacro.Tables("tbSubCategory").Rows.Count - 1
                    Zeile = dsMacro.Tables("tbSubCategory").Rows(i)
                    OldUKey = Zeile.Item("UKey")
                    newID = Zeile.Item("SubCategoryID")
                    OldLock = Zeile.Item("Locked")
                    ' Single quotes in the key are doubled so it stays a valid string literal in
                    ' the Select filter; for example, A'B becomes 'A''B'.
                    zeilen = dsMacroNew.Tables("tbSubCategory").Select("UKey='" & OldUKey.Replace("'", "''") & "'")

                    ' DeleteMacros removes only the locked macros of that subcategory. If unlocked
                    ' macros remain, the subcategory is kept and unlocked so this pruning no
                    ' longer applies to it; otherwise it is queued for deletion.
                    If zeilen.Count = 0 And OldLock = True Then
                        DeleteMacros(newID)
                        ' Select returns current rows only, so macros just deleted by DeleteMacros
                        ' are not counted.
                        ZeileZuLoeschen = dsMacro.Tables("tbMacro").Select("SubcategoryID=" & newID)
                        If ZeileZuLoeschen.Count > 0 Then
                            Zeile.Item("Locked") = False
                        Else
                            LöschDb.Add(newID)
                        End If
                    End If
                Next
                ' Deletion is deferred until after the loop so the index-based scan over Rows is
                ' not disturbed by rows being deleted while it runs.
                If LöschDb.Count > 0 Then
                    For i = 0 To LöschDb.Count - 1
                        LöschID = LöschDb.Item(i)
                        ZeileZuLoeschen = dsMacro.Tables("tbSubCategory").Select("SubCategoryID=" & LöschID)
                        If ZeileZuLoeschen.Count > 0 Then ZeileZuLoeschen(0).Delete()
                    Next
                End If
            End If

            ' Pass 2 repeats the check for categories: a locked category that still owns
            ' subcategories is kept and unlocked, and an empty one is queued. Subcategories
            ' removed in pass 1 no longer count.
            If dsMacro.Tables("tbCategory").Rows.Count > 0 Then
                LöschDb = New ArrayList
                For i = 0 To dsMacro.Tables("tbCategory").Rows.Count - 1
                    Zeile = dsMacro.Tables("tbCategory").Rows(i)
                    OldUKey = Zeile.Item("UKey")
                    newID = Zeile.Item("CategoryID")
                    OldLock = Zeile.Item("Locked")
                    zeilen = dsMacroNew.Tables("tbCategory").Select("UKey='" & OldUKey.Replace("'", "''") & "'")

                    If zeilen.Count = 0 And OldLock = True Then
                        ZeileZuLoeschen = dsMacro.Tables("tbSubCategory").Select("CategoryID=" & newID)
                        If ZeileZuLoeschen.Count > 0 Then
                            Zeile.Item("Locked") = False
                        Else
                            LöschDb.Add(newID)
                        End If
                    End If
                Next
                If LöschDb.Count > 0 Then
                    For i = 0 To LöschDb.Count - 1
                        LöschID = LöschDb.Item(i)
                        ZeileZuLoeschen = dsMacro.Tables("tbCategory").Select("CategoryID=" & LöschID)
                        If ZeileZuLoeschen.Count > 0 Then ZeileZuLoeschen(0).Delete()
                    Next
                End If
            End If

            Dim NewCats As Long = dsMacroNew.Tables("tbCategory").Rows.Count

            ' Pass 3: every locked update category without an equally keyed row in dsMacro is
            ' appended with its fields copied. No CategoryID is assigned here.
            If NewCats > 0 Then
                For i = 0 To NewCats - 1
                    ZeileNew = dsMacroNew.Tables("tbCategory").Rows(i)
                    Lock = ZeileNew.Item("Locked")

                    If Lock Then
                        OldUKey = ZeileNew.Item("UKey")

                        Dim zahl As System.Int64 = dsMacro.Tables("tbCategory").Rows().Count
                        For index = 0 To zahl - 1
                            Zeile = dsMacro.Tables("tbCategory").Rows(index)
                            UKey = Zeile.Item("UKey")
                            If UKey = OldUKey Then
                                gefunden = True
                                Exit For
                            End If
                        Next
                        If Not gefunden Then
                            zeileneu = dsMacro.Tables("tbCategory").NewRow
                            zeileneu("CategoryName") = ZeileNew.Item("CategoryName")
                            zeileneu("Icon") = ZeileNew.Item("Icon")
                            zeileneu("Description") = ZeileNew.Item("Description")
                            zeileneu("Locked") = True
                            zeileneu("SaveDate") = ZeileNew.Item("SaveDate")
                            zeileneu("UKey") = ZeileNew.Item("UKey")
                            dsMacro.Tables("tbCategory").Rows.Add(zeileneu)
                        End If
                        ' gefunden is reset for the next update row; otherwise one match would
                        ' suppress every later insertion.
                        gefunden = False
                    End If
                Next
            Else
                ' Returns with Fehler set.
                Fehler = True
                MsgBox(txDbError, MsgBoxStyle.Critical + MsgBoxStyle.SystemModal, txMacromanager)
                Exit Sub
            End If

            ' Pass 4 runs after all inserts, so each locked update category finds a partner:
            ' either an existing row or one just appended.
            If NewCats > 0 Then
                For i = 0 To NewCats - 1
                    ZeileNew = dsMacroNew.Tables("tbCategory").Rows(i)
                    Lock = ZeileNew.Item("Locked")

                    If Lock Then
                        OldUKey = ZeileNew.Item("UKey")

                        For index = 0 To dsMacro.Tables("tbCategory").Rows().Count - 1
                            Zeile = dsMacro.Tables("tbCategory").Rows(index)
                            UKey = Zeile.Item("UKey")
                            If UKey = OldUKey Then
                                ' The two files number categories independently, so both IDs are
                                ' passed on. The update ID selects rows in dsMacroNew; the old ID
                                ' is what rows in dsMacro must reference.
                                UpdateOldID = Zeile.Item("CategoryID")
                                UpdateNewID = ZeileNew.Item("CategoryID")

                                ' Parent values of 0 select the subcategories directly under the
                                ' category, so the recursion starts at the top of this category's
                                ' tree.
                                UpdateSubCategory(UpdateNewID, UpdateOldID, 0, 0)

                                ' The category's own fields are refreshed after its subtree has
                                ' been processed; SaveDate and UKey keep their existing values.
                                Zeile.Item("CategoryName") = ZeileNew.Item("CategoryName")
                                Zeile.Item("Locked") = True
                                Zeile.Item("Icon") = ZeileNew.Item("Icon")
                                Zeile.Item("Description") = ZeileNew.Item("Description")
                                Exit For
                            End If
                        Next
                    End If
                Next
            Else
                MsgBox(txDbError, MsgBoxStyle.Critical + MsgBoxStyle.SystemModal, txMacromanager)
                Exit Sub
            End If

        Catch ex As Exception
            Fehler = True
            ' Err.Description carries the message of the caught exception.
            MsgBox(txUpdateErrorDb & " 'Category': " & Err.Description, MsgBoxStyle.Critical + MsgBoxStyle.SystemModal, txMacromanager)
        End Try
    End Sub

    ''' <summary>
    ''' Synchronises one level of the subcategory tree under a category. NewID and NewSubCatIdf
    ''' select update rows by CategoryID and parent SubCategoryIDF, while OldID and OldSubCatIdf
    ''' give the category and parent to use in dsMacro. It recurses on each matched subcategory, so
    ''' the whole tree below the starting parent is processed. This assumes the SubCategoryIDF links
    ''' in the update form no cycle.
    ''' </summary>
    Private Sub UpdateSubCategory(ByVal NewID As Integer, ByVal OldID As Integer, ByVal NewSubCatIdf As Integer, ByVal OldSubCatIdf As Integer)
        Dim i As Integer = 0
        Dim index As Integer = 0
        Dim UKey As String = ""
        Dim OldUKey As String = ""
        Dim Lock As Boolean = False
        Dim OldLock As Boolean = False
        Dim strMessage As String = ""
        Dim UpdateOldID As Integer = 0
        Dim UpdateNewID As Integer = 0
        Dim NewSubCatID, NewCatID, NewCatIdf, OldSubCatID, OldCatID, OldCatIdf As Integer
        Dim gefunden As Boolean = False
        Dim zeilen(), zeileneu, Zeile, ZeileNew As DataRow

        Try
            ' anzCat counts the subcategory rows of the update, not categories.
            Dim anzCat As Long = dsMacroNew.Tables("tbSubCategory").Rows.Count

            If anzCat > 0 Then
                For i = 0 To anzCat - 1
                    ZeileNew = dsMacroNew.Tables("tbSubCategory").Rows(i)
                    Lock = ZeileNew.Item("Locked")
                    NewCatID = ZeileNew.Item("CategoryID")
                    NewCatIdf = ZeileNew.Item("SubCategoryIDF")
                    ' Only locked update subcategories of the current category and parent are
                    ' considered. Other rows are skipped, but they still advance the progress bar
                    ' in the second loop.
                    If Lock And NewCatID = NewID And NewCatIdf = NewSubCatIdf Then
                        OldUKey = ZeileNew.Item("UKey")

                        Dim zahl As System.Int64 = dsMacro.Tables("tbSubCategory").Rows().Count
                        For index = 0 To zahl - 1
                            Zeile = dsMacro.Tables("tbSubCategory").Rows(index)
                            UKey = Zeile.Item("UKey")
                            OldCatID = Zeile.Item("CategoryID")
                            ' The match in dsMacro uses UKey and category but not the parent
                            ' value. A keyed row already under another parent in the same category
                            ' therefore counts as found and is not duplicated.
                            If UKey = OldUKey And OldCatID = OldID Then
                                gefunden = True
                                Exit For
                            End If
                        Next
                        If Not gefunden Then
                            ' New rows are attached to the dsMacro category and parent, never to
                            ' the update's IDs. For example, an update row under category 7
                            ' becomes a row under old category 3 if those categories share a UKey.
                            zeileneu = dsMacro.Tables("tbSubCategory").NewRow
                            zeileneu.Item("CategoryID") = OldID
                            zeileneu.Item("SubCategoryIDF") = OldSubCatIdf
                            zeileneu.Item("SubcategoryName") = ZeileNew.Item("SubcategoryName")
                            zeileneu.Item("Description") = ZeileNew.Item("Description")
                            zeileneu.Item("Locked") = True
                            zeileneu.Item("SaveDate") = ZeileNew.Item("SaveDate")
                            zeileneu.Item("UKey") = ZeileNew.Item("UKey")
                            dsMacro.Tables("tbSubCategory").Rows.Add(zeileneu)
                        End If
                        gefunden = False
                    End If
                Next
            Else
                ' Unlike the empty-category case in UpdateCategory, this path does not set Fehler.
                MsgBox(txDbError, MsgBoxStyle.Critical + MsgBoxStyle.SystemModal, txMacromanager)
                Exit Sub
            End If

            ' The second loop runs after all missing rows were added, so every eligible update row
            ' now has a dsMacro partner.
            If anzCat > 0 Then
                For i = 0 To anzCat - 1
                    ZeileNew = dsMacroNew.Tables("tbSubCategory").Rows(i)
                    Lock = ZeileNew.Item("Locked")
                    NewCatID = ZeileNew.Item("CategoryID")
                    NewCatIdf = ZeileNew.Item("SubCategoryIDF")
                    If Lock And NewCatID = NewID And NewCatIdf = NewSubCatIdf Then
                        OldUKey = ZeileNew.Item("UKey")
                        For index = 0 To dsMacro.Tables("tbSubCategory").Rows().Count - 1
                            Zeile = dsMacro.Tables("tbSubCategory").Rows(index)
                            UKey = Zeile.Item("UKey")
                            OldCatID = Zeile.Item("CategoryID")

                            If UKey = OldUKey And OldCatID = OldID Then
                                ' The recursion descends first, passing this subcategory's two IDs
                                ' as the new parent values. Children are therefore synchronised
                                ' before this subcategory's macros and fields.
                                UpdateSubCategory(NewID, OldID, ZeileNew.Item("SubCategoryID"), Zeile.Item("SubCategoryID"))

                                ' Failures in the macro update and the field copy are swallowed
                                ' here and do not set Fehler. Errors inside UpdateMacros set it
                                ' through that method's own handler.
                                Try
                                    NewSubCatID = ZeileNew.Item("SubCategoryID")
                                    OldSubCatID = Zeile.Item("SubCategoryID")
                                    UpdateMacros(NewSubCatID, OldSubCatID)
                                    Zeile.Item("SubCategoryName") = ZeileNew.Item("SubCategoryName")
                                    Zeile.Item("Locked") = True
                                    Zeile.Item("Description") = ZeileNew.Item("Description")
                                Catch ex As Exception

                                End Try
                                Exit For
                            End If
                        Next
                    End If
                    ' One step is added per update subcategory row scanned. The cap at Anz keeps
                    ' Value from exceeding Maximum, which would throw.
                    If ProgressBar1.Value < Anz Then
                        ProgressBar1.Value = ProgressBar1.Value + 1
                    End If
                Next
            Else
                MsgBox(txDbError, MsgBoxStyle.Critical + MsgBoxStyle.SystemModal, txMacromanager)
                Exit Sub
            End If
        Catch ex As Exception
            Fehler = True
            MsgBox(txUpdateErrorDb & " 'SubCategory': " & Err.Description, MsgBoxStyle.Critical + MsgBoxStyle.SystemModal, txMacromanager)
        End Try
    End Sub

    ''' <summary>
    ''' Removes the locked macros of one dsMacro subcategory together with every profile pointing at
    ''' them; unlocked macros and their profiles stay. IDs are collected first and rows are deleted
    ''' by Select afterwards. Profiles go before macros so that none is left referring to a deleted
    ''' macro. When tbMacro is empty, nothing is touched, including profiles.
    ''' </summary>
    Private Sub DeleteMacros(ByVal OldSubCat As Integer)
        Dim zeile As DataRow
        Dim ZeileZuLoeschen() As DataRow
        Dim OldLock As Boolean = False
        If dsMacro.Tables("tbMacro").Rows.Count > 0 Then
            Dim IDMacro As Integer = 0
            Dim LöschDb As New ArrayList
            For i = 0 To dsMacro.Tables("tbMacro").Rows.Count - 1
                zeile = dsMacro.Tables("tbMacro").Rows(i)
                OldLock = zeile.Item("Locked")
                IDMacro = zeile.Item("MacroID")
                If zeile.Item("SubCategoryID") = OldSubCat And OldLock = True Then LöschDb.Add(IDMacro)
            Next

            ' Datenbank Profile anpassen
            If dsMacro.Tables("tbProfile").Rows.Count > 0 Then
                Dim LöschDbProfile As New ArrayList
                Dim IDProfil As Integer
                Dim IDMacroProfil As Integer
                For i = 0 To dsMacro.Tables("tbProfile").Rows.Count - 1
                    zeile = dsMacro.Tables("tbProfile").Rows(i)
                    IDMacroProfil = zeile.Item("MacroID")
                    IDProfil = zeile.Item("PrfID")
                    ' Profiles are chosen by their MacroID only, whatever their own Locked value.
                    If LöschDb.Contains(IDMacroProfil) Then LöschDbProfile.Add(IDProfil)
                Next

                If LöschDbProfile.Count > 0 Then
                    Dim LöschProfileID As Integer
                    For i = 0 To LöschDbProfile.Count - 1
                        LöschProfileID = LöschDbProfile.Item(i)
                        ZeileZuLoeschen = dsMacro.Tables("tbProfile").Select("PrfID=" & LöschProfileID)
                        If ZeileZuLoeschen.Count > 0 Then ZeileZuLoeschen(0).Delete()
                    Next
                End If
            End If

            If LöschDb.Count > 0 Then
                Dim LöschMacroID As Integer
                For i = 0 To LöschDb.Count - 1
                    LöschMacroID = LöschDb.Item(i)
                    ZeileZuLoeschen = dsMacro.Tables("tbMacro").Select("MacroID=" & LöschMacroID)
                    If ZeileZuLoeschen.Count > 0 Then ZeileZuLoeschen(0).Delete()
                Next
            End If
        End If
    End Sub

    ''' <summary>
    ''' Replaces the locked macros of a dsMacro subcategory with the locked macros of the matching
    ''' update subcategory, then copies their profiles. Old locked rows are deleted first, so edits
    ''' made to them are discarded while unlocked macros remain.
    ''' </summary>
    Private Sub UpdateMacros(ByVal NewSubCat As Integer, ByVal OldSubCat As Integer)
        Dim i As Integer = 0
        Dim index As Integer = 0
        Dim index2 As Integer = 0
        Dim UKey As String = ""
        Dim OldUKey As String = ""
        Dim Lock As Boolean = False
        Dim OldLock As Boolean = False
        Dim ProfileLock As Boolean = False
        Dim strMessage As String = ""
        Dim MacroID As Integer
        Dim MacroNewID As Integer
        Dim MacroUKey As String = ""
        Dim NewProfileMacroID As Integer
        Dim zeilen(), zeileneuMacro, ZeileMacroneu, ZeileMacro, zeileneu, ZeileNew As DataRow

        Try
            ' Loeschen von Makros in Datenbank Makros-alt
            DeleteMacros(OldSubCat)

            ' Ueberschreiben und Hinzufuegen in Datenbank Makros-alt
            If dsMacroNew.Tables("tbMacro").Rows.Count > 0 Then
                ' Each copy keeps the data fields but is moved to OldSubCat. MacroID is not set
                ' here, so the profile pass below reads it back from the matching dsMacro row.
                For i = 0 To dsMacroNew.Tables("tbMacro").Rows.Count - 1
                    ZeileMacroneu = dsMacroNew.Tables("tbMacro").Rows(i)
                    OldLock = ZeileMacroneu.Item("Locked")

                    If ZeileMacroneu.Item("SubcategoryID") = NewSubCat And OldLock = True Then
                        zeileneuMacro = dsMacro.Tables("tbMacro").NewRow
                        zeileneuMacro.Item("SubcategoryID") = OldSubCat
                        zeileneuMacro.Item("Name") = ZeileMacroneu.Item("Name")
                        zeileneuMacro.Item("Description") = ZeileMacroneu.Item("Description")
                        zeileneuMacro.Item("Type") = ZeileMacroneu.Item("Type")
                        zeileneuMacro.Item("Filename") = ZeileMacroneu.Item("Filename")
                        zeileneuMacro.Item("SaveDate") = ZeileMacroneu.Item("SaveDate")
                        zeileneuMacro.Item("Locked") = True
                        zeileneuMacro.Item("UKey") = ZeileMacroneu.Item("UKey")
                        zeileneuMacro.Item("Picture") = ZeileMacroneu.Item("Picture")
                        dsMacro.Tables("tbMacro").Rows.Add(zeileneuMacro)
                    End If
                Next
            End If

            ' Aktualisierung Datenbank Makros-alt
            If dsMacroNew.Tables("tbMacro").Rows.Count > 0 Then
                For i = 0 To dsMacroNew.Tables("tbMacro").Rows.Count - 1
                    ZeileMacroneu = dsMacroNew.Tables("tbMacro").Rows(i)
                    OldLock = ZeileMacroneu.Item("Locked")

                    'Makros-neu
                    If ZeileMacroneu.Item("SubcategoryID") = NewSubCat And OldLock = True Then
                        'Macros-neu-ID
                        MacroNewID = ZeileMacroneu.Item("MacroID")

                        'Macros-neu Ukey
                        MacroUKey = ZeileMacroneu.Item("UKey")

                        'Macros-alt
                        For index = 0 To dsMacro.Tables("tbMacro").Rows().Count - 1
                            ' The first dsMacro macro with the same UKey is taken, searching the
                            ' whole table rather than only OldSubCat. Because rows just added sit
                            ' at the end, an earlier row with that key anywhere in the table wins.
                            ZeileMacro = dsMacro.Tables("tbMacro").Rows(index)

                            'Macros-alt Ukey
                            UKey = ZeileMacro.Item("UKey")

                            ' Gleiche Ukeys Macros-alt und Macros-neu
                            If UKey = MacroUKey Then
                                MacroID = ZeileMacro.Item("MacroID")

                                ' Datenbank Profile aktualisieren
                                For index2 = 0 To dsMacroNew.Tables("tbProfile").Rows().Count - 1
                                    ZeileNew = dsMacroNew.Tables("tbProfile").Rows(index2)

                                    'Profile-neu
                                    NewProfileMacroID = ZeileNew.Item("MacroID")

                                    ' Each update profile of the update macro is added under the
                                    ' dsMacro MacroID. For example, if update macro 12 is matched
                                    ' to dsMacro macro 40, every profile with MacroID 12 gets a
                                    ' new row with MacroID 40.
                                    If NewProfileMacroID = MacroNewID Then
                                        ' Datenbank Profile hinzufügen
                                        zeileneu = dsMacro.Tables("tbProfile").NewRow
                                        zeileneu.Item("MacroID") = MacroID
                                        zeileneu.Item("Supplier") = ZeileNew.Item("Supplier")
                                        zeileneu.Item("Dwg") = ZeileNew.Item("Dwg")
                                        zeileneu.Item("DiffX") = ZeileNew.Item("DiffX")
                                        zeileneu.Item("DiffY") = ZeileNew.Item("DiffY")
                                        zeileneu.Item("MirrX") = ZeileNew.Item("MirrX")
                                        zeileneu.Item("MirrY") = ZeileNew.Item("MirrY")
                                        zeileneu.Item("Rotate") = ZeileNew.Item("Rotate")
                                        zeileneu.Item("Layer") = ZeileNew.Item("Layer")
                                        zeileneu.Item("Locked") = True
                                        zeileneu.Item("SaveDate") = ZeileNew.Item("SaveDate")
                                        zeileneu.Item("UKey") = ZeileNew.Item("UKey")
                                        dsMacro.Tables("tbProfile").Rows.Add(zeileneu)
                                    End If
                                Next

                                ' Only the first UKey match receives profiles.
                                Exit For
                            End If
                        Next
                    End If
                Next
            End If

        Catch ex As Exception
            Fehler = True
            MsgBox(txUpdateErrorDb & " 'Macros': " & Err.Description, MsgBoxStyle.Critical + MsgBoxStyle.SystemModal, txMacromanager)
        End Try
    End Sub

End Class
