''' <summary>
''' Members of clsMacros that no port holds: the palette's state flag, the greyed list items and the message
''' texts with their German defaults. The tree, list view and category loading, the macro lock, script
''' creation and category deletion are 008's clsMacros.LoadTree, linked.
''' </summary>
Partial Public Class clsMacros

#Region "Palette"

    Public RestoreMe As Boolean = False

    ''' <summary>
    ''' The list items greyed by the last selection; ListView_SelectedIndexChanged resets them.
    ''' </summary>
    Private GreyItem() As ListViewItem

#End Region

#Region "language (messages)"

    Private txFiletypeAcad As String = "Dieser Dateityp kann nicht in die Zeichnung gezogen werden"
    Private txInvalidChars As String = "Ungültige Zeichen"
    Private txInvalidName As String = "Ungültiger Name"
    Private txListExecuteError As String = "Die Lisp-Datei konnte nicht geladen werden"
    Private txMacroError As String = "Das Makro konnte nicht ausgeführt werden"
    Private txNewDbFound As String = "Eine neue Makro-Datenbank wurde gefunden. Jetzt aktualisieren?"
    Private txNoFrameInfo As String = "Zu diesem Skript gibt es keine Rahmendaten (XML-Datei)"
    Private txNoMacroSelected As String = "Kein Makro gewählt"
    Private txNoMacroToDelete As String = "Kein Makro zum Löschen gewählt"
    Private txRenameFolder As String = "Ordner umbenennen"
    Private txScriptExecuteError As String = "Das Skript konnte nicht ausgeführt werden"
    Private txTypeCannotEdit As String = "Dieser Dateityp kann nicht bearbeitet werden"

#End Region

End Class
