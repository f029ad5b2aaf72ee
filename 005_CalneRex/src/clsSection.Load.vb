Partial Public Class clsSection
    Inherits System.Windows.Forms.UserControl

    ' Brought over from 007 (clsSection.Load): the library database and its parameter substitutes that
    ' fill_parameters reads for every profile of a section.
    Private Sub clsSection_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        'initialisiere DB

        dbini()

        m_dts_ParamStringTable = g_obj_MD.getAllParameterSubstitute()

    End Sub

End Class
