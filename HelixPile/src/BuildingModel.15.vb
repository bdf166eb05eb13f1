' Restores a Wall2 from a list of XML nodes by matching each node's local name to one property and
' converting its text, and declares the Section structure of area, centroid, radius and a circular
' flag. Nodes may arrive in any order.
Partial Module BuildingModel

    Partial Public Class Wall2
        Public Sub ReadToXML(ByRef xmlnodes As Xml.XmlNodeList)

            ' Matching uses the local name only, so namespace prefixes are ignored. Names not
            ' listed are skipped, and a repeated name overwrites the earlier value.
            For Each x As Xml.XmlNode In xmlnodes
                Select Case x.LocalName

                    ' InnerText is converted implicitly to the property's type, so text that
                    ' doesn't parse, such as "abc" for a number, throws here.
                    Case "H" : Height = x.InnerText
                    Case "T" : Thickness = x.InnerText
                    Case "Type" : Type = x.InnerText
                    Case "xb1" : StartX = x.InnerText
                    Case "yb1" : StartY = x.InnerText
                    Case "xb2" : EndX = x.InnerText
                    Case "yb2" : EndY = x.InnerText
                    Case "zb" : BaseElevation = x.InnerText
                    Case "W" : Weight = x.InnerText
                    ' Array and material nodes go to helpers that read their child content rather
                    ' than InnerText.
                    Case "IsActive" : XmlStore.ReadBooleanArrayFromXML(x, IsActive)
                    Case "DENS" : DENS = x.InnerText
                    ' The text is converted to an Integer and read as a packed ARGB value.
                    Case "MyColor" : MyColor = Color.FromArgb(x.InnerText)
                    Case "PERcentOpen" : PERcentOpen = x.InnerText
                    Case "USE_MAT" : USE_MAT = x.InnerText
                    Case "MAT" : MaterialRoutines.ReadStructuralMaterialXML(Material, x)
                    Case "LoadsType" : LoadsType = x.InnerText
                    Case "Load_I" : Load_I = x.InnerText
                    Case "Load_J" : Load_J = x.InnerText
                    Case "Load_K" : Load_K = x.InnerText
                    Case "Load_Index" : Load_Index = x.InnerText
                    Case "IsLocationType" : IsLocationType = x.InnerText
                    Case "LoadBearingType" : LoadBearingType = x.InnerText
                    Case "eCrit" : eCrit = x.InnerText
                    Case "MatCritIndex" : MatCritIndex = x.InnerText


                End Select
            Next
        End Sub

    End Class
    ''' <summary>
    ''' Fields are public, and a new Section starts with zeros and False.
    ''' </summary>
    Public Structure Section
        Dim Area As Double
        Dim CentroidX As Double
        Dim CentroidY As Double
        Dim Radius As Double
        Dim IsCircular As Boolean
    End Structure
End Module
