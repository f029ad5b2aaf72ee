Partial Public Class clsSection
    Inherits System.Windows.Forms.UserControl

    ' Prepares the library database and loads its parameter substitutes, which fill_parameters
    ' reads for every profile of a section.
    Private Sub clsSection_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        'initialisiere DB

        dbini()

        m_dts_ParamStringTable = g_obj_MD.getAllParameterSubstitute()

    End Sub

End Class
