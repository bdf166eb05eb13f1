''' <summary>
''' Holds how soil layering is defined, selected by StratigraphyType: one boring, several borings
''' through a geological model, or volumes. load builds that model only in the multi-boring mode.
''' The XML methods save and restore the four integer settings.
''' </summary>
Public Class SoilStratigraphy3DFEM
    Public StratigraphyType As Integer = StratigraphyType_Boring

    Public Const StratigraphyType_Boring As Integer = 0
    Public BoringIndex As Integer = 1

    Public Const StratigraphyType_MultiBorings As Integer = 1
    Public GEOmodel As geologicalModel3D
    Public ExtrapolationType As Integer = 1
    Public RestructureType As Integer = 0

    Public Const StratigraphyType_Volumes As Integer = 2
    Public SoilLayers As FEvolume3D

    Public Sub New()
    End Sub

    Public Sub load()
        If Me.StratigraphyType = StratigraphyType_MultiBorings Then
            ' Settings are read from the project's SoilStratigraphy object, and CreateVolumes runs
            ' on that object's GEOmodel. These match Me only when Me is that object.
            GEOmodel = New geologicalModel3D(MOD_3D_Project.Project3D, MOD_3D_Project.Project3D.Borings, MOD_3D_Project.Project3D.SoilStratigraphy.ExtrapolationType, MOD_3D_Project.Project3D.SoilStratigraphy.RestructureType)
            MOD_3D_Project.Project3D.SoilStratigraphy.GEOmodel.CreateVolumes()
        End If
    End Sub


    Public Sub AdjustBoringToMax()
        ' Only ever lowers the index: 5 with three borings becomes 2, and no borings gives -1.
        BoringIndex = Math.Min(BoringIndex, MOD_3D_Project.Project3D.Borings.Count - 1)
    End Sub


    Public Sub WriteToXML(ByRef wn As Xml.XmlWriter, ByRef GENNAME As String, ByRef ID As String)
        wn.WriteStartElement(GENNAME)
        wn.WriteAttributeString("ID", ID)
        wn.WriteElementString("StratigraphyType", StratigraphyType)
        wn.WriteElementString("BoringIndex", BoringIndex)
        wn.WriteElementString("ExtrapolationType", ExtrapolationType)
        wn.WriteElementString("RestructureType", RestructureType)
        wn.WriteEndElement()
    End Sub

    ''' <summary>
    ''' Children are matched by name in any order, and unknown names are ignored. CInt throws on
    ''' non-numeric text.
    ''' </summary>
    Public Sub ReadXML(ByRef wn1 As Xml.XmlNodeList)
        For Each node As Xml.XmlNode In wn1
            Select Case node.LocalName
                Case "StratigraphyType"
                    StratigraphyType = CInt(node.InnerText)
                Case "BoringIndex"
                    BoringIndex = CInt(node.InnerText)
                Case "ExtrapolationType"
                    ExtrapolationType = CInt(node.InnerText)
                Case "RestructureType"
                    RestructureType = CInt(node.InnerText)
            End Select
        Next
    End Sub


End Class
