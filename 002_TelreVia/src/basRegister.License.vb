Imports System.IO

Partial Public Class basRegister

    ''' <summary>
    ''' The start's licence check of lic_N.xml, the same check the plug-ins make (ClsCheckReg): no file or an
    ''' invalid one -> the registration form; expired -> renew from the server; fewer than 31 days left -> asks
    ''' to renew. A valid licence is shown on the splash and stamped in the registry (CreateKeys).
    ''' </summary>
    Private Sub CheckLicenseing()
        Dim Check As New ClsCheckReg
        Dim LogoFile As String = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & "\CALDATEC\" & xVersion & "\Layout-View.bmp"
        XmlFile = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & "\CALDATEC\" & xVersion & "\lic_N.xml"
        If Diag = True Then MsgBox("CheckLicenseing: " & XmlFile, MsgBoxStyle.SystemModal, Nothing)
        If Not File.Exists(XmlFile) Then
            WriteLine(2, txNotRegistered)
            RegisterNew(txNotRegistered)
            Exit Sub
        End If
        productCode = Check.GetSerial(XmlFile)
        ExpiryDate = Check.GetExpiryDate(XmlFile)
        If productCode = "0" Then
            If ExpiryDate <> Date.MinValue And ExpiryDate < Today Then
                WriteLine(2, txExpired)
                RenewLicense(txExpired)
            Else
                WriteLine(2, txNotValid)
                RegisterNew(txNotValid)
            End If
            Exit Sub
        End If

        Dim DaysLeft As Long = DateDiff(DateInterval.Day, Today, ExpiryDate)
        WriteLine(2, txSerialNo & productCode & " " & txValidTo & ExpiryDate.ToString("dd.MM.yyyy"))
        If File.Exists(LogoFile) Then stegInfo = Split(New clsANTSTPHClass().Pull(LogoFile), "$")
        frmRegSplash.LabelInfo.Text = If(stegInfo IsNot Nothing AndAlso stegInfo.Length = 12, txLicensedFor & stegInfo(10) & vbCrLf, "") _
            & txSerialNo & productCode & vbCrLf & txValidTo & ExpiryDate.ToString("dd.MM.yyyy")
        If DaysLeft < 31 Then
            If MsgBox(txLicense1 & DaysLeft & txLicense2 & vbCrLf & txLicense3, MsgBoxStyle.SystemModal + MsgBoxStyle.YesNo, txExipry) = MsgBoxResult.Yes Then
                RenewLicense(txLicense1 & DaysLeft & txLicense2)
            End If
        End If
        CreateKeys()
    End Sub

End Class
