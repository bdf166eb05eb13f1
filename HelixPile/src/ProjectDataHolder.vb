''' <summary>
''' Keeps a reference to one ProjectData2, set when the holder is constructed.
''' </summary>
Friend Class ProjectDataHolder
    Friend Data As ProjectData2

    Public Sub New(ByRef p_data As ProjectData2)
        Data = p_data
    End Sub
End Class
