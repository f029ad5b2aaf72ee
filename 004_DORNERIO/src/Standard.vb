''' <summary>
''' Holds one program-wide field of type doMD that any code can reach.
''' </summary>
Module Standard
    Public g_obj_MD As doMD

End Module
