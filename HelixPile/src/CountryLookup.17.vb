' Holds a data source's connection settings, builds a path from them, and saves and loads those
' settings as XML; it also defines plain containers for project options, layout ID lists and
' grouped entries. GetFilePath reads ConnectionType to pick which stored path or label to return,
' so the fields must be set, by ReadXML or directly, before it gives a useful result. WriteToXML
' emits one element per source whose child elements ReadXML later matches by local name.
' LayoutData's Clone copies list contents into new lists rather than sharing the originals.
Imports System.Xml

Partial Module CountryLookup

    Partial Public Class DataSource

        ''' <summary>
        ''' Chooses the result by ConnectionType. A value of 0 or any unlisted value gives an empty
        ''' string, 3 gives Label, and 1 or 2 join a leading slice of sourcePath with FilePath or
        ''' DatabasePath. sourcePath is only read and is never reassigned, although it is passed
        ''' ByRef.
        ''' </summary>
        Public Function GetFilePath(ByRef sourcePath As String) As String
            Dim result As String
            Select Case ConnectionType
                Case 0
                    result = ""
                Case 2
                    ' Case 2 cuts sourcePath at the last occurrence of one separator, with start
                    ' and length offsets taken from BinaryResources, so the slice length follows
                    ' where that separator sits. If the separator is absent, LastIndexOf returns
                    ' -1 and the length shrinks by one. Substring throws if the resulting length
                    ' is negative or runs past the end of the string.
                    Dim separatorPos As Integer = sourcePath.LastIndexOf(TextDecoder.Decode("", 61934))
                    sourcePath.LastIndexOf(TextDecoder.Decode("", 58379))
                    result = sourcePath.Substring(BinaryResources.GetInt(1), separatorPos + BinaryResources.GetInt(0)) & DatabasePath
                Case 1
                    sourcePath.LastIndexOf(TextDecoder.Decode("", 61934))
                    ' Case 1 measures to the last occurrence of a different separator from the one
                    ' case 2 uses, and it appends FilePath instead of DatabasePath.
                    Dim altSeparatorPos As Integer = sourcePath.LastIndexOf(TextDecoder.Decode("", 58379))
                    result = sourcePath.Substring(BinaryResources.GetInt(1), altSeparatorPos + BinaryResources.GetInt(0)) & FilePath
                Case 3
                    result = Label
                Case Else
                    result = ""
            End Select
            Return result
        End Function

        ''' <summary>
        ''' Writes one element named by GENNAME (by default FileReferenceSourceOptions) that carries
        ''' ID as an attribute and four child elements in a fixed order: the connection type as
        ''' text, then FilePath, DatabasePath and Label. The caller owns the writer and must have it
        ''' positioned where an element may start.
        ''' </summary>
        Public Sub WriteToXML(ByRef w As XmlWriter, ByRef ID As String, Optional ByRef GENNAME As String = "FileReferenceSourceOptions")
            w.WriteStartElement(GENNAME)
            w.WriteAttributeString(TextDecoder.Decode("", 58195), ID)
            w.WriteElementString(TextDecoder.Decode("", 60482), CStr(ConnectionType))
            w.WriteElementString(TextDecoder.Decode("", 63506), FilePath)
            w.WriteElementString(TextDecoder.Decode("", 61818), DatabasePath)
            w.WriteElementString(TextDecoder.Decode("", 62715), Label)
            w.WriteEndElement()
        End Sub

        ''' <summary>
        ''' Expects the child nodes of one saved source element. Each node whose local name matches
        ''' one of the four names sets the matching field; any other node is skipped. A field whose
        ''' node is missing keeps its current value.
        ''' </summary>
        Public Sub ReadXML(ByRef nodes As XmlNodeList)
            For Each node As XmlNode In nodes
                Select Case node.LocalName
                    Case TextDecoder.Decode("", 59679)
                        ' CInt throws if the text is not numeric, which stops the loop with any
                        ' earlier fields already assigned.
                        ConnectionType = CInt(node.InnerText)
                    Case TextDecoder.Decode("", 57654)
                        FilePath = node.InnerText
                    Case TextDecoder.Decode("", 61566)
                        DatabasePath = node.InnerText
                    Case TextDecoder.Decode("", 58001)
                        Label = node.InnerText
                End Select
            Next
        End Sub
    End Class

    ''' <summary>
    ''' Only DefaultValue gets a start value, taken from BinaryResources; StartValue and EndValue
    ''' stay at 0 until they are set.
    ''' </summary>
    Public Class ProjectOptions
        Public StartValue As Double
        Public EndValue As Double
        Public DefaultValue As Double

        Public Sub New()
            DefaultValue = BinaryResources.GetDouble(9)
        End Sub
    End Class

    ''' <summary>
    ''' Named lists of integer IDs and pair selections. The constructor makes every list empty
    ''' rather than Nothing, so a new instance can be filled without null checks.
    ''' </summary>
    Public Class LayoutData
        Public AlphaIds As List(Of Integer)
        Public BetaIds As List(Of Integer)
        Public GammaIds As List(Of Integer)
        Public DeltaIds As List(Of Integer)
        Public EpsilonIds As List(Of Integer)
        Public ZetaIds As List(Of Integer)
        Public EtaIds As List(Of Integer)
        Public ThetaIds As List(Of Integer)
        Public IotaIds As List(Of Integer)
        Public KappaIds As List(Of Integer)
        Public LambdaIds As List(Of Integer)
        Public MuIds As List(Of Integer)
        Public NuIds As List(Of Integer)
        Public XiIds As List(Of Integer)
        Public OmicronIds As List(Of Integer)
        Public PiItems As List(Of PairItemModule.PairItemSelection)
        Public RhoIds As List(Of Integer)
        Public SigmaIds As List(Of Integer)
        Public TauIds As List(Of Integer)
        Public UpsilonItems As List(Of PairItemModule.PairItemSelection)
        Public PhiItems As List(Of PairItemModule.PairItemSelection)
        Public ChiItems As List(Of PairItemModule.PairItemSelection)
        Public PsiIds As List(Of Integer)
        Public OmegaIds As List(Of Integer)

        Public Sub New()
            AlphaIds = New List(Of Integer)()
            BetaIds = New List(Of Integer)()
            GammaIds = New List(Of Integer)()
            DeltaIds = New List(Of Integer)()
            EpsilonIds = New List(Of Integer)()
            ZetaIds = New List(Of Integer)()
            EtaIds = New List(Of Integer)()
            ThetaIds = New List(Of Integer)()
            IotaIds = New List(Of Integer)()
            KappaIds = New List(Of Integer)()
            LambdaIds = New List(Of Integer)()
            MuIds = New List(Of Integer)()
            NuIds = New List(Of Integer)()
            XiIds = New List(Of Integer)()
            OmicronIds = New List(Of Integer)()
            PiItems = New List(Of PairItemModule.PairItemSelection)()
            RhoIds = New List(Of Integer)()
            SigmaIds = New List(Of Integer)()
            TauIds = New List(Of Integer)()
            UpsilonItems = New List(Of PairItemModule.PairItemSelection)()
            PhiItems = New List(Of PairItemModule.PairItemSelection)()
            ChiItems = New List(Of PairItemModule.PairItemSelection)()
            PsiIds = New List(Of Integer)()
            OmegaIds = New List(Of Integer)()
        End Sub

        ''' <summary>
        ''' Builds a new LayoutData and copies each list's elements into the copy's own list, so
        ''' adding to or removing from one instance's lists does not change the other's. Most lists
        ''' that are Nothing in the source stay Nothing in the copy, but AlphaIds becomes an empty
        ''' list. The unchecked lists (BetaIds through ZetaIds, IotaIds, KappaIds, NuIds and RhoIds)
        ''' must not be Nothing, because AddRange throws on Nothing.
        ''' </summary>
        Public Function Clone() As LayoutData
            Dim copy As New LayoutData()
            If AlphaIds IsNot Nothing Then
                copy.AlphaIds.AddRange(AlphaIds)
            End If
            copy.BetaIds.AddRange(BetaIds)
            copy.GammaIds.AddRange(GammaIds)
            copy.DeltaIds.AddRange(DeltaIds)
            copy.EpsilonIds.AddRange(EpsilonIds)
            copy.ZetaIds.AddRange(ZetaIds)
            If EtaIds Is Nothing Then
                copy.EtaIds = Nothing
            Else
                copy.EtaIds.AddRange(EtaIds)
            End If
            If ThetaIds Is Nothing Then
                copy.ThetaIds = Nothing
            Else
                copy.ThetaIds.AddRange(ThetaIds)
            End If
            copy.IotaIds.AddRange(IotaIds)
            copy.KappaIds.AddRange(KappaIds)
            If LambdaIds IsNot Nothing Then
                copy.LambdaIds.AddRange(LambdaIds)
            Else
                copy.LambdaIds = Nothing
            End If
            If MuIds Is Nothing Then
                copy.MuIds = Nothing
            Else
                copy.MuIds.AddRange(MuIds)
            End If
            copy.NuIds.AddRange(NuIds)
            If XiIds Is Nothing Then
                copy.XiIds = Nothing
            Else
                copy.XiIds.AddRange(XiIds)
            End If
            If OmicronIds Is Nothing Then
                copy.OmicronIds = Nothing
            Else
                copy.OmicronIds.AddRange(OmicronIds)
            End If
            If PiItems Is Nothing Then
                copy.PiItems = Nothing
            Else
                copy.PiItems.AddRange(PiItems)
            End If
            copy.RhoIds.AddRange(RhoIds)
            If SigmaIds Is Nothing Then
                copy.SigmaIds = Nothing
            Else
                copy.SigmaIds.AddRange(SigmaIds)
            End If
            If TauIds Is Nothing Then
                copy.TauIds = Nothing
            Else
                copy.TauIds.AddRange(TauIds)
            End If
            If UpsilonItems Is Nothing Then
                copy.UpsilonItems = Nothing
            Else
                copy.UpsilonItems.AddRange(UpsilonItems)
            End If
            If PhiItems Is Nothing Then
                copy.PhiItems = Nothing
            Else
                copy.PhiItems = New List(Of PairItemModule.PairItemSelection)()
                copy.PhiItems.AddRange(PhiItems)
            End If
            If ChiItems Is Nothing Then
                copy.ChiItems = Nothing
            Else
                copy.ChiItems.AddRange(ChiItems)
            End If
            If PsiIds Is Nothing Then
                copy.PsiIds = Nothing
            Else
                copy.PsiIds.AddRange(PsiIds)
            End If
            If OmegaIds Is Nothing Then
                copy.OmegaIds = Nothing
            Else
                copy.OmegaIds.AddRange(OmegaIds)
            End If
            Return copy
        End Function
    End Class

    ''' <summary>
    ''' A numbered group that owns a list of entries; Items starts empty so callers can add to it
    ''' without a null check.
    ''' </summary>
    Public Class Group
        Public GroupId As Integer
        Public Items As List(Of Entry)

        Public Sub New()
            Items = New List(Of Entry)()
        End Sub
    End Class

    ''' <summary>
    ''' A numbered entry holding a list of integers; Items is likewise created empty.
    ''' </summary>
    Public Class Entry
        Public EntryId As Integer
        Public Items As List(Of Integer)

        Public Sub New()
            Items = New List(Of Integer)()
        End Sub
    End Class

End Module
