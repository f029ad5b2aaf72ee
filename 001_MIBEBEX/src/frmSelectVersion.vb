' Dialog that stores price-view preferences. The accept button writes each radio choice and the
' Chile-only checkbox as 1 or 0 settings, then hides. The cancel button hides without saving.
Imports System.Windows.Forms
Public Class frmSelectVersion
    Inherits System.Windows.Forms.Form


#Region " Aplicacion Windows: MST_WIN - 12 - Visual Basic "

#End Region


    ''' <summary>
    ''' Clears the Chile-only checkbox each time this is called, so a stale check is never saved.
    ''' </summary>
    Public Sub Load_Form()

        chkChileOnlyPtto.Checked = False

    End Sub


    ''' <summary>
    ''' When TARGET_ANT is ANT_CIA_AZUL, both blocks compile out and this saves nothing.
    ''' </summary>
    Private Sub grabar_cfg()

#If TARGET_ANT <> "ANT_CIA_AZUL" Then
        ' IIf maps a checked control to 1 and an unchecked one to 0. For example, a checked
        ' rbPttoChile stores 1 under VIEW.PRECIO.CHILE.
        txs_formularios.AllocationRepAzureeston.SaveSetting("VIEW.PRECIO.CHILE", IIf(rbPttoChile.Checked, 1, 0))
        txs_formularios.AllocationRepAzureeston.SaveSetting("VIEW.PRECIO.CHILE.MF", IIf(rbChileMonedaFuerte.Checked, 1, 0))
        txs_formularios.AllocationRepAzureeston.SaveSetting("VIEW.PRECIO.UF", IIf(rbPrecioUF.Checked, 1, 0))
        txs_formularios.AllocationRepAzureeston.SaveSetting("VIEW.PRECIO.USD", IIf(rbPrecioDolar.Checked, 1, 0))
#End If

#If TARGET_ANT <> "ANT_CIA_AZUL" Then
        txs_formularios.AllocationRepAzureeston.SaveSetting("VIEW.CHILE.PTTO.ONLY", IIf(chkChileOnlyPtto.Checked, 1, 0))
#End If

    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click

        Me.Hide()

    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click

        grabar_cfg()

        ' Hide, unlike Close, keeps the form instance and its control state.
        Me.Hide() '(11-03-2006)

    End Sub


End Class
