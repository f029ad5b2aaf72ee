Imports ZwSoft.ZwCAD.ApplicationServices
Imports ZwSoft.ZwCAD.DatabaseServices
Imports ZwcadStandin

''' <summary>The ungated layer commands, run at the command line of the drawing.</summary>
Public Class LayerTests

    <Fact>
    Public Sub LayCommands_CreateTheirLayers_AndMakeThemCurrent()
        If RanInChild(GetType(LayerTests)) Then Return
        ' Each pair is a command and the layer it creates. The current-layer check ignores case.
        For Each c As String() In {New String() {"x_lay", "XREF"}, New String() {"k_lay", "xline"}, New String() {"p_lay", "018_POINT"}, New String() {"w_lay", "WIPEOUT"}, New String() {"m_lay", "MVIEW"}}
            Run(c(0))
            Assert.NotNull(Layer(c(1)))
            Assert.Equal(c(1), CurrentLayer(), StringComparer.OrdinalIgnoreCase)
        Next
        ' Colour indices the commands give three of the layers.
        Assert.Equal(27S, Layer("WIPEOUT").Color.ColorIndex)
        Assert.Equal(6S, Layer("MVIEW").Color.ColorIndex)
        Assert.Equal(9S, Layer("XREF").Color.ColorIndex)
        ' A second call finds the layer and only makes it current again.
        Run("x_lay")
        Assert.Equal("XREF", CurrentLayer(), StringComparer.OrdinalIgnoreCase)
        Assert.Empty(Host.Errors)
        Assert.Empty(Host.NotAvailable)
    End Sub

    <Fact>
    Public Sub Pfrieze_FreezesThePickedObjectsLayer_Punfrieze_ThawsAll()
        If RanInChild(GetType(LayerTests)) Then Return
        ' AddLine returns the line's handle, which MBA_Pfrieze takes as its object answer.
        Dim h As String = AddLine("ST_EDGE")
        AddLine("AL_HIDD")
        Run("MBA_Pfrieze", h)
        Assert.True(Layer("ST_EDGE").IsFrozen)
        Assert.False(Layer("AL_HIDD").IsFrozen)
        Run("MBA_Punfrieze")
        Assert.False(Layer("ST_EDGE").IsFrozen)
        Assert.Empty(Host.Errors)
    End Sub

    <Fact>
    Public Sub MLeaderOff_SwitchesOffTheLayersNamedLikeMLeaderStyles_On_SwitchesThemOn()
        If RanInChild(GetType(LayerTests)) Then Return
        Dim styles As New List(Of String)
        ' Reads the multileader style names in a read transaction. The first name then serves as a
        ' layer name.
        Using tr As Transaction = Db.TransactionManager.StartTransaction()
            Dim d As DBDictionary = CType(tr.GetObject(Db.MLeaderStyleDictionaryId, OpenMode.ForRead), DBDictionary)
            For Each e As DBDictionaryEntry In d
                styles.Add(e.Key)
            Next
        End Using
        Assert.NotEmpty(styles)
        AddLine(styles(0))
        AddLine("ML_OTHER")
        Run("MBA_MLEADEROFF")
        Assert.True(Layer(styles(0)).IsOff)
        Assert.False(Layer("ML_OTHER").IsOff)
        Run("MBA_MLEADERON")
        Assert.False(Layer(styles(0)).IsOff)
        Assert.Empty(Host.Errors)
    End Sub

    <Fact>
    Public Sub SetMat_SwitchesToTheMaterialLayerOfUsers3_OnlyWhenItIsNotOff()
        If RanInChild(GetType(LayerTests)) Then Return
        Dim clayer As String = CurrentLayer()
        ' USERS3 empty counts as OFF: no switch.
        Run("MBA_SetMatC", "HIDD")
        Assert.Equal(clayer, CurrentLayer())
        Application.SetSystemVariable("USERS3", "ST")
        Run("MBA_SetMatC", "HIDD")
        Assert.Equal("ST_HIDD", CurrentLayer())
        ' "edge" takes the linetype of USERS4 when one is set; the LISP form decodes "$" and "~".
        Application.SetSystemVariable("USERS3", "AL")
        Application.SetSystemVariable("USERS4", "CENT")
        ' In the LISP form "edge" is replaced by USERS4, so AL plus CENT gives AL_CENT.
        Run("(MBA_SetMatZ ""edge"")")
        Assert.Equal("AL_CENT", CurrentLayer())
        ' "A$B" becomes "AL_A B", with "$" decoded to a space.
        Run("(MBA_SetMatZ ""A$B"")")
        Assert.Equal("AL_A B", CurrentLayer())
        Assert.NotNull(Layer("ST_HIDD"))
        Assert.Empty(Host.Errors)
    End Sub

End Class
