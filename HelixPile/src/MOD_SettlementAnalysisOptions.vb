''' <summary>
''' Stores which of three DX extrapolation methods is chosen, plus a user angle, turns that choice
''' into a distribution angle, and writes or reads both values as child elements of one XML element.
''' </summary>
Module MOD_SettlementAnalysisOptions
    Public Class GlobalSettlementAnalysisOption
        Public MethodExtrapolateDX As Integer

        Public Const MethodExtrapolateDX_AtFootingElevation As Integer = 0
        Public Const MethodExtrapolateDX_AtDefaultAngle As Integer = 1
        Public Const MethodExtrapolateDX_AtUserAngle As Integer = 2

        Public UserDistributionAngle As Double = 60

        Public Function ReturnDistributionAngleForDX() As Double
            ' Any method value outside 0 to 2 keeps this 0; for example, method 2 with a user
            ' angle of 45 returns 45, while method 1 ignores the user angle and returns 60.
            ReturnDistributionAngleForDX = 0
            Select Case MethodExtrapolateDX
                Case MethodExtrapolateDX_AtFootingElevation
                    Return 0
                Case MethodExtrapolateDX_AtDefaultAngle
                    Return 60
                Case MethodExtrapolateDX_AtUserAngle
                    Return UserDistributionAngle
            End Select
        End Function

        Sub WriteToXML(ByRef w As Xml.XmlWriter, ByRef ID As String, Optional ByRef GENNAME As String = "GlobalSettlementAnalysisOptions")
            w.WriteStartElement(GENNAME)
            w.WriteAttributeString("ID", ID)
            w.WriteElementString("MethodExtrapolateDX", MethodExtrapolateDX)
            w.WriteElementString("UserDistributionAngle", UserDistributionAngle)
            w.WriteEndElement()
        End Sub

        ''' <summary>
        ''' Expects the child nodes of the element WriteToXML wrote; names it does not know are
        ''' skipped, and missing ones leave their current values.
        ''' </summary>
        Public Sub ReadXML(ByRef wl As Xml.XmlNodeList)
            For Each e1 As Xml.XmlNode In wl
                Select Case e1.LocalName
                    Case "MethodExtrapolateDX"
                        ' InnerText is converted implicitly, so non-numeric text throws.
                        MethodExtrapolateDX = e1.InnerText
                    Case "UserDistributionAngle"
                        UserDistributionAngle = e1.InnerText
                End Select
            Next

        End Sub

    End Class


End Module
