Imports System.Xml

Module ProjectModels

    ''' <summary>
    ''' Basic information about a GeoBase project
    ''' </summary>
    Class GeoBaseProjectInfo

        ''' <summary>
        ''' User defined name of project
        ''' </summary>
        Public Name As String

        ''' <summary>
        ''' Used for the document file number (user defined project ID, etc)
        ''' </summary>
        Public ProjectID As String

        ''' <summary>
        ''' ID in the database. If this has never been published to the database, this number will be -1.
        ''' </summary>
        Public DatabaseProjectID As Integer = -1

        ''' <summary>
        ''' Project file/folder name in working directory
        ''' </summary>
        Public LocalFileName As String

        ''' <summary>
        ''' If true, this project is shown on the map
        ''' </summary>
        Public IsActive As Boolean

        Public DateStarted = Date.Today
        Public DateCompleted = Date.Today

        ''' <summary>
        ''' Primary location of the project
        ''' </summary>
        Public Address As New MapAddress

        ''' <summary>
        ''' A list of Companies involved in this project
        ''' </summary>
        Public Companies As New List(Of CompanyInfo)

        ''' <summary>
        ''' A list of personal contacts involved in this project
        ''' </summary>
        Public Contacts As New List(Of PersonalContactInfo)

        ''' <summary>
        ''' Summary of tests done at this project
        ''' </summary>
        Public TestSummaries As New List(Of TestSummaryInfo)

        ''' <summary>
        ''' Number of geologic borings in project
        ''' </summary>
        Public NumberBoringLogs As Integer

        ''' <summary>
        ''' Number of SPT tests in project
        ''' </summary>
        Public NumberSPT As Integer

        ''' <summary>
        ''' Number of CPT tests in project
        ''' </summary>
        Public NumberCPT As Integer

        ''' <summary>
        ''' Current template number. It is incremented each time a new template tag is requested.
        ''' </summary>
        Public Shared TemplateNumber As Integer

        ''' <summary>
        ''' Unit system of the project
        ''' </summary>
        Public UnitSystem As Integer

        ''' <summary>
        ''' Information on project areas and zones
        ''' </summary>
        Public ProjectAreas As New List(Of ProjectArea)

        ''' <summary>
        ''' Reference origin of the project
        ''' </summary>
        Public RefLatitude As Double

        Public RefLongitude As Double
        Public RefAxisTheta As Double

        Public Sub New()
            TemplateNumber = -1
        End Sub

        ''' <summary>
        ''' Copy summary information from the heavy (not filter) project data (with all methods, edits, etc)
        ''' </summary>
        Public Sub GenerateSummarysFromGeoTest(ByRef project As ProjectTests, ByRef Borings As List(Of BoringHelpers.Boring), ByRef SPTs As List(Of SptAnalysis.BoringRecord), ByRef Cones As List(Of CptSounding), ByRef projectInfo As ProjectInfoHelper.ProjectInfo2, localProject As Boolean)
            Me.Name = projectInfo.Name
            Me.UnitSystem = projectInfo.UnitSystem
            If localProject Then Me.ProjectID = projectInfo.FileNumber
            Me.NumberBoringLogs = Borings.Count - 1
            Me.NumberSPT = SPTs.Count
            Me.NumberCPT = Cones.Count

            Me.TestSummaries.Clear()
            If project.PrimaryTests.Count > 0 Then Me.TestSummaries.Add(New TestSummaryInfo(BinaryResources.GetInt(17), project.PrimaryTests))
            If project.FieldVaneTests.Count > 0 Then Me.TestSummaries.Add(New TestSummaryInfo(BinaryResources.GetInt(2), project.FieldVaneTests))
            If project.OCRprofiles.Count > 0 Then Me.TestSummaries.Add(New TestSummaryInfo(BinaryResources.GetInt(18), project.OCRprofiles))
            If project.TertiaryTests.Count > 0 Then Me.TestSummaries.Add(New TestSummaryInfo(BinaryResources.GetInt(15), project.TertiaryTests))
        End Sub

        Public Sub WriteToXML(ByRef x As XmlWriter, ByRef ID As String)
            x.WriteStartElement("GeoBaseProjectInfo")
            x.WriteStartAttribute("ID", ID)
            x.WriteElementString("Name", Me.Name)
            x.WriteElementString("ProjectID", Me.ProjectID)
            x.WriteElementString("DatabaseProjectID", Me.DatabaseProjectID)
            x.WriteElementString("LocalFileName", Me.LocalFileName)
            x.WriteElementString("IsActive", Me.IsActive)

            If Me.DateStarted IsNot Nothing Then
                x.WriteElementString("DateStarted", Me.DateStarted.ToOADate()) : End If

            If Me.DateCompleted IsNot Nothing Then
                x.WriteElementString("DateCompleted", Me.DateCompleted.ToOADate()) : End If

            x.WriteElementString("UnitSystem", Me.UnitSystem)

            x.WriteElementString("NumberBoringLogs", Me.NumberBoringLogs)
            x.WriteElementString("NumberSPT", Me.NumberSPT)
            x.WriteElementString("NumberCPT", Me.NumberCPT)

            x.WriteElementString("TemplateNumber", Me.TemplateNumber)
            Me.Address.WriteToXML(x, "Address")

            Dim ID2 As Integer
            For Each company As CompanyInfo In Companies
                ID2 += 1
                company.WriteToXML(x, ID2)
            Next

            ID2 = 0
            For Each contact As PersonalContactInfo In Contacts
                ID2 += 1
                contact.WriteToXML(x, ID2)
            Next
            ID2 = 0
            For Each summary As TestSummaryInfo In Me.TestSummaries
                summary.WriteToXML(x, ID2)
            Next

            ID2 = 0
            For Each area As ProjectArea In ProjectAreas
                Dim areaTag As String = TextDecoder.Decode("", 61492)
                area.WriteToXML(x, ID2, areaTag)
            Next


            x.WriteElementString("RefLatitude", Me.RefLatitude)
            x.WriteElementString("RefLongitude", Me.RefLongitude)
            x.WriteElementString("RefAxisTheta", Me.RefAxisTheta)
            x.WriteEndElement()
        End Sub

        Public Sub ReadFromXML(ByRef xL As XmlNodeList)
            Me.Companies.Clear()
            Me.TestSummaries.Clear()
            Me.Contacts.Clear()
            Me.ProjectAreas.Clear()
            Me.DateCompleted = Nothing
            Me.DateStarted = Nothing
            GeoBaseProjectInfo.TemplateNumber = -1

            For Each o As XmlNode In xL
                Select Case o.LocalName
                    Case "Name" : Me.Name = o.InnerText
                    Case "ProjectID" : Me.ProjectID = o.InnerText
                    Case "DatabaseProjectID" : DatabaseProjectID = CInt(o.InnerText)
                    Case "LocalFileName" : Me.LocalFileName = o.InnerText
                    Case "IsActive" : Me.IsActive = CBool(o.InnerText)
                    Case "DateStarted" : Try : Dim test As Double = o.InnerText : Me.DateStarted = Date.FromOADate(test) : Catch ex As Exception : End Try
                    Case "DateCompleted" : Try : Dim test As Double = o.InnerText : Me.DateCompleted = Date.FromOADate(test) : Catch ex As Exception : End Try
                    Case "UnitSystem" : Me.UnitSystem = o.InnerText
                    Case "Address" : Address = New MapAddress : Address.ReadXML(o)
                    Case "NumberBoringLogs" : Me.NumberBoringLogs = o.InnerText
                    Case "NumberSPT" : Me.NumberSPT = o.InnerText
                    Case "NumberCPT" : Me.NumberCPT = o.InnerText
                    Case "CompanyInfo" : Dim ci As New CompanyInfo : ci.ReadXML(o.ChildNodes) : Companies.Add(ci)
                    Case "PersonalContactInfo" : Dim ci As New PersonalContactInfo : ci.ReadXML(o.ChildNodes) : Contacts.Add(ci)
                    Case "TestSummaryInfo" : Dim ci As New TestSummaryInfo : ci.ReadFromXML(o.ChildNodes) : TestSummaries.Add(ci)
                    Case "ProjectArea" : Dim ct As New ProjectArea : ct.ReadXML(o.ChildNodes) : ProjectAreas.Add(ct)
                    Case "TemplateNumber" : GeoBaseProjectInfo.TemplateNumber = o.InnerText
                    Case "RefLatitude" : Me.RefLatitude = o.InnerText
                    Case "RefLongitude" : Me.RefLongitude = o.InnerText
                    Case "RefAxisTheta" : Me.RefAxisTheta = o.InnerText
                End Select
            Next
        End Sub

        Public Function GetMapPinDescription() As String
            GetMapPinDescription = Me.Name
            If Me.NumberBoringLogs > 0 Then GetMapPinDescription += Chr(10) + CStr(Me.NumberBoringLogs) + " Locations"
            If Me.NumberCPT > 0 Then GetMapPinDescription += Chr(10) + CStr(Me.NumberCPT) + " CPTs"
        End Function

        ''' <summary>
        ''' Get a unique template ID (increments template number)
        ''' </summary>
        Public Shared Function GetNextTemplateTag() As String
            TemplateNumber += 1
            Return "_Template" + CStr(TemplateNumber)
        End Function

    End Class

    ''' <summary>
    ''' Summary information about a GeoTest project
    ''' </summary>
    Class TestSummaryInfo
        Public TestKind As Integer
        Public ItemCount As Integer

        Public Sub New()

        End Sub

        Public Sub New(ByRef kind As Integer, ByRef tests As List(Of TestRecord2))
            Me.TestKind = kind
            Me.ItemCount = CInt(tests.Count - 1)
        End Sub

        Public Sub WriteToXML(ByRef x As XmlWriter, ByRef ID As String)
            x.WriteStartElement("TestSummaryInfo")
            x.WriteStartAttribute("ID", ID)
            x.WriteElementString("Type", CStr(Me.TestKind))
            x.WriteEndElement()
        End Sub

        Public Sub ReadFromXML(ByRef xL As XmlNodeList)
            For Each o As XmlNode In xL
                Select Case o.LocalName
                    Case "Type" : Me.TestKind = o.InnerText
                End Select
            Next
        End Sub
    End Class

End Module
