Partial Module basLayertools

    ''' <summary>
    ''' Options of LayerChange. The numbers are the ones its callers pass: 1 on/off (CheckLayer
    ''' "LayerOn"), 2 freeze (PFrieze, CheckLayer "Frozen"), 3 on and thaw (SetCurrentLayer), 4 lock
    ''' (CheckLayer "Locked"), 5 on and unlock (CheckLayer on an existing layer); 6 and 7 follow in
    ''' the order of LayerChange's Select Case.
    ''' </summary>
    Public Enum xLayerChange
        OnOff = 1
        Frozen = 2
        LayerOn = 3
        Locked = 4
        OnOffLocked = 5
        LockedFrozen = 6
        CFL = 7
    End Enum

    ''' <summary>
    ''' Options of LayerProperty, numbered as its callers pass them: 3 description, 5 frozen in new
    ''' viewports, 6 plottable (CheckLayer); 1, 2 and 4 follow the order of its Select Case.
    ''' </summary>
    Public Enum xLayerProperty
        Farbe = 1
        Linientyp = 2
        Description = 3
        Layername = 4
        FrozenViewport = 5
        Plottable = 6
    End Enum

End Module
