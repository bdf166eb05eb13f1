''' <summary>
''' Holds contact records for companies and people, and the phone and email entries they own, with
''' code to write each record to XML and read it back. Writing starts at a company or person. It
''' writes its own element, then its plain fields as child elements, then TAGS, then each phone,
''' address and email in turn. Reading runs the other way: a record's ReadXML gets a node list,
''' picks out child elements by local name, and builds a new nested object for each phone, email or
''' address element. The element names in WriteToXML and ReadXML must match exactly, or the data is
''' lost on the way back.
''' </summary>
Module ContactModels

    ''' <summary>
    ''' Company record. Its lists are created when they are declared, so both methods can clear them
    ''' or loop over them without checking for null.
    ''' </summary>
    Class CompanyInfo
        Public Name As String
        Public ParentAccount As String
        Public IsActive As Boolean
        Public TAGS As New List(Of String)
        Public Telephone As New List(Of Telephone)
        Public Emails As New List(Of EmailInfo)
        Public Addresses As New List(Of MapDataHelpers.MapAddress)
        Public MAJOR_TYPE As Integer
        ''' <summary>
        ''' Each entry in Codes is written as its own MINOR_TYPES element, in list order.
        ''' </summary>
        Public Codes As New List(Of Integer)

        ''' <summary>
        ''' Writes one CompanyInfo element and closes only that element, so the caller must place
        ''' the writer where an element is allowed. Boolean and Integer values become text by
        ''' implicit conversion, so IsActive is written as "True" or "False".
        ''' </summary>
        Public Sub WriteToXML(ByRef x As Xml.XmlWriter, ByRef ID As String)
            Dim IDI As Integer
            x.WriteStartElement("CompanyInfo")
            x.WriteStartAttribute("ID", ID)
            x.WriteElementString("Name", Name)
            x.WriteElementString("ParentAccount", ParentAccount)
            x.WriteElementString("IsActive", IsActive)

            x.WriteElementString("MAJOR_TYPE", MAJOR_TYPE)
            For Each Y In Codes
                x.WriteElementString("MINOR_TYPES", Y)
            Next
            For Each t In TAGS
                x.WriteElementString("TAGS", t)
            Next

            ' IDI numbers each list from 1 and starts again for the next list. Two phones and one
            ' email give phone IDs 1 and 2 and email ID 1. The Integer is turned into the String
            ' ID parameter on each call.
            IDI = 0
            For Each T In Telephone
                IDI += 1
                T.WriteToXML(x, IDI)
            Next

            IDI = 0
            For Each LA In Addresses
                IDI += 1
                LA.WriteToXML(x, IDI)
            Next

            IDI = 0
            For Each E In Emails
                IDI += 1
                E.WriteToXML(x, IDI)
            Next

            x.WriteEndElement()

        End Sub
        ''' <summary>
        ''' Expects the child nodes of a CompanyInfo element, not the element itself. The lists are
        ''' cleared first, so reading into an object that is used again does not add duplicates.
        ''' Plain fields are not reset, so an element that is missing leaves the old value in place.
        ''' Element names with no Case are skipped.
        ''' </summary>
        Sub ReadXML(ByRef a As Xml.XmlNodeList)
            Dim T As Telephone
            TAGS.Clear()
            Telephone.Clear()
            Emails.Clear()
            Addresses.Clear()
            For Each a_i As Xml.XmlNode In a
                Select Case a_i.LocalName
                    Case "Name"
                        Name = a_i.InnerText
                    Case "ParentAccount"
                        ParentAccount = a_i.InnerText
                    Case "IsActive"
                        ' Implicit conversion accepts "True" or "False" and throws
                        ' InvalidCastException on other text. The same holds for MAJOR_TYPE with
                        ' text that is not a number.
                        IsActive = a_i.InnerText
                    Case "MAJOR_TYPE"
                        MAJOR_TYPE = a_i.InnerText
                    Case "TAGS"
                        Dim tag As String = a_i.InnerText
                        TAGS.Add(tag)
                    Case "Telephone"
                        T = New Telephone
                        T.ReadXML(a_i.ChildNodes)
                        Telephone.Add(T)
                    Case "EmailInfo"
                        Dim Em As New EmailInfo
                        Em.ReadXML(a_i.ChildNodes)
                        Emails.Add(Em)
                    ' Unlike the phone and email readers, which get ChildNodes, MapAddress.ReadXML
                    ' is given the node itself.
                    Case "MapAddress"
                        Dim MA As New MapDataHelpers.MapAddress
                        MA.ReadXML(a_i)
                        Addresses.Add(MA)
                End Select
            Next
        End Sub
        Public Const Variant0 As Integer = 0
        Public Const Variant1 As Integer = 1
        Public Const Variant2 As Integer = 2
        Public Const Variant3 As Integer = 3
        Public Const Variant4 As Integer = 4
        Public Const Variant5 As Integer = 5
        Public Const Variant6 As Integer = 6
        Public Const Variant7 As Integer = 7
        Public Const Variant8 As Integer = 8
    End Class
    ''' <summary>
    ''' Person record. It is written and read the same way as CompanyInfo, with name, title and
    ''' notes fields in place of the account, type and code fields.
    ''' </summary>
    Class PersonalContactInfo
        Public FirstName As String
        Public MiddleName As String
        Public LastName As String
        Public Initials As String
        Public CompanyName As String
        Public Title As String
        Public Notes As String
        Public TAGS As New List(Of String)
        Public IsEmployee As Boolean
        Public Telephone As New List(Of Telephone)
        Public Emails As New List(Of EmailInfo)
        Public Addresses As New List(Of MapDataHelpers.MapAddress)


        ''' <summary>
        ''' Name fields come first, then IsEmployee and TAGS, then numbered phones, addresses and
        ''' emails, each list numbered from 1.
        ''' </summary>
        Public Sub WriteToXML(ByRef x As Xml.XmlWriter, ByRef ID As String)
            Dim IDI As Integer
            x.WriteStartElement("PersonalContactInfo")
            x.WriteStartAttribute("ID", ID)
            x.WriteElementString("FirstName", FirstName)
            x.WriteElementString("MiddleName", MiddleName)
            x.WriteElementString("LastName", LastName)
            x.WriteElementString("Initials", Initials)
            x.WriteElementString("CompanyName", CompanyName)
            x.WriteElementString("Title", Title)
            x.WriteElementString("Notes", Notes)
            x.WriteElementString("IsEmployee", IsEmployee)
            For Each t In TAGS
                x.WriteElementString("TAGS", t)
            Next


            IDI = 0
            For Each T In Telephone
                IDI += 1
                T.WriteToXML(x, IDI)
            Next

            IDI = 0
            For Each LA In Addresses
                IDI += 1
                LA.WriteToXML(x, IDI)
            Next

            IDI = 0
            For Each E In Emails
                IDI += 1
                E.WriteToXML(x, IDI)
            Next

            x.WriteEndElement()

        End Sub
        ''' <summary>
        ''' Clears only the four lists. String fields keep their earlier values when their elements
        ''' are missing from the node list.
        ''' </summary>
        Sub ReadXML(ByRef a As Xml.XmlNodeList)
            Dim T As Telephone
            TAGS.Clear()
            Telephone.Clear()
            Emails.Clear()
            Addresses.Clear()
            For Each a_i As Xml.XmlNode In a
                Select Case a_i.LocalName
                    Case "FirstName"
                        FirstName = a_i.InnerText
                    Case "MiddleName"
                        MiddleName = a_i.InnerText
                    Case "LastName"
                        LastName = a_i.InnerText
                    Case "Initials"
                        Initials = a_i.InnerText
                    Case "CompanyName"
                        CompanyName = a_i.InnerText
                    Case "Title"
                        Title = a_i.InnerText
                    Case "Notes"
                        Notes = a_i.InnerText
                    Case "IsEmployee"
                        ' A value for IsEmployee that is not "True" or "False" throws
                        ' InvalidCastException here.
                        IsEmployee = a_i.InnerText
                    Case "TAGS"
                        Dim tag As String = a_i.InnerText
                        TAGS.Add(tag)
                    Case "Telephone"
                        T = New Telephone
                        T.ReadXML(a_i.ChildNodes)
                        Telephone.Add(T)
                    Case "EmailInfo"
                        Dim Em As New EmailInfo
                        Em.ReadXML(a_i.ChildNodes)
                        Emails.Add(Em)
                    Case "MapAddress"
                        Dim MA As New MapDataHelpers.MapAddress
                        MA.ReadXML(a_i)
                        Addresses.Add(MA)
                End Select
            Next
        End Sub
    End Class


    ''' <summary>
    ''' One phone number owned by a company or person record. It is numbered by its owner when
    ''' written.
    ''' </summary>
    Class Telephone
        Public Number As String
        Public Country As String
        Public Type As Integer
        Public IsPrimary As Boolean
        Public Label As String
        ''' <summary>
        ''' Element names differ from field names: IsPrimary is stored as IsDefault and Label as
        ''' Notes. ReadXML maps them back, so renaming either side alone breaks the round trip.
        ''' </summary>
        Public Sub WriteToXML(ByRef x As Xml.XmlWriter, ByRef ID As String)
            x.WriteStartElement("Telephone")
            x.WriteStartAttribute("ID", ID)
            x.WriteElementString("Number", Number)
            x.WriteElementString("Country", Country)
            x.WriteElementString("Type", Type)
            x.WriteElementString("IsDefault", IsPrimary)
            x.WriteElementString("Notes", Label)
            x.WriteEndElement()
        End Sub
        ''' <summary>
        ''' Takes the children of a Telephone element and does not clear any field. It relies on
        ''' callers passing a new instance, as both record readers do.
        ''' </summary>
        Sub ReadXML(ByRef a As Xml.XmlNodeList)
            For Each a_i As Xml.XmlNode In a
                Select Case a_i.LocalName
                    Case "Number"
                        Number = a_i.InnerText
                    Case "Country"
                        Country = a_i.InnerText
                    Case "Type"
                        ' Text that is not a number throws InvalidCastException when it is
                        ' converted to Type.
                        Type = a_i.InnerText
                    Case "IsDefault"
                        IsPrimary = a_i.InnerText
                    Case "Notes"
                        Label = a_i.InnerText
                End Select
            Next
        End Sub
        Public Const Variant0 As Integer = 0
        Public Const Variant1 As Integer = 1
        Public Const Variant2 As Integer = 2
        Public Const Variant3 As Integer = 3
        Public Const Variant4 As Integer = 4
        Public Const Variant5 As Integer = 5
    End Class


    ''' <summary>
    ''' One email address owned by a record. It is written with the same name mapping as Telephone.
    ''' </summary>
    Class EmailInfo
        Public Address As String
        Public Type As Integer
        Public Label As String
        Public IsPrimary As Boolean
        ''' <summary>
        ''' Rank, Weight and Score are never written or read, so a loaded instance keeps 0, 1 and 3.
        ''' </summary>
        Public Rank As Integer = 0
        Public Weight As Integer = 1
        Public Score As Integer = 3
        ''' <summary>
        ''' IsPrimary is written as IsDefault and Label as Notes, matching the names ReadXML looks
        ''' for.
        ''' </summary>
        Public Sub WriteToXML(ByRef x As Xml.XmlWriter, ByRef ID As String)
            x.WriteStartElement("EmailInfo")
            x.WriteStartAttribute("ID", ID)
            x.WriteElementString("Address", Address)
            x.WriteElementString("Type", Type)
            x.WriteElementString("IsDefault", IsPrimary)
            x.WriteElementString("Notes", Label)
            x.WriteEndElement()
        End Sub
        ''' <summary>
        ''' Fields with no matching element stay as they are. A new instance from the caller
        ''' therefore keeps its defaults for them.
        ''' </summary>
        Sub ReadXML(ByRef a As Xml.XmlNodeList)
            For Each a_i As Xml.XmlNode In a
                Select Case a_i.LocalName
                    Case "Address"
                        Address = a_i.InnerText
                    Case "Type"
                        Type = a_i.InnerText
                    Case "IsDefault"
                        IsPrimary = a_i.InnerText
                    Case "Notes"
                        Label = a_i.InnerText
                End Select
            Next
        End Sub
    End Class
End Module
