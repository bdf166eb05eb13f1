' Handles the cloud license for the program: it connects with stored credentials, decrypts the
' server's pipe-separated reply and turns it into on/off flags for a fixed list of feature
' modules. Credentials and a table of row data are kept in AES-encrypted text files in
' GeneralDirectory, written and read through VB file number 181. SetMods must run before
' GetLicense, because activation only flags modules already in the list. ModuleIsActive then
' answers by position in that list.
Imports DeepExCloud
Imports System.Linq

Module MOD_DeepEXcloud

    ''' <summary>
    ''' Shared instance that the rest of the program uses; ReadFromFile and ReadFromFile24 also read
    ''' its Fname when checking whether the file exists.
    ''' </summary>
    Public DXremote As New MOD_DeepEXcloud.DXremoteCheck
    Public Class DXremoteCheck

        ''' <summary>
        ''' File paths are built by plain concatenation with Fname or Fname24, so this value must
        ''' already end with a directory separator.
        ''' </summary>
        Public Shared GeneralDirectory As String

        Public Fname As String = "Remote.TXT"
        Public Fname24 As String = "Remote24.TXT"
        Public LicenseMode As Integer = LicenseMode_DeepEXcloud
        Public Const LicenseMode_PCguard As Integer = 0
        Public Const LicenseMode_USB As Integer = 1
        Public Const LicenseMode_NetworkUSB As Integer = 2
        Public Const LicenseMode_DeepEXcloud As Integer = 3

        Public CheckAtIntervals As Boolean
        Public IntervalSeconds As Integer = 600
        Public dcloud As New DeepExCloud.CloudServiceWrapper
        Public UserName As String
        Public Pass As String
        Public actCode As String

        Public OrderDate As Date
        Public TimeStamp As Date
        Public ProductCodeToMatch As String
        Public Modules As New List(Of ModuleCondition)

        Public IsNetWork As Integer '0-PCGuard, 1-USB key,   2-NetworkUSB key 
        Public DaysLeft As Integer
        Public DaysWarning As Integer = 30

        Public SkipInitialSetting As Boolean = False
        ''' <summary>
        ''' Rows filled by ReadFromFile24; each row holds up to three non-blank fields.
        ''' </summary>
        Public EncrList As List(Of List(Of String)) = New List(Of List(Of String))


        Public Sub New()
            SetMods()
        End Sub


        ''' <summary>
        ''' Returns True only when the decrypted reply starts with OK, case-insensitive, and its
        ''' fourth field equals ProductCodeToMatch; module flags change only on success.
        ''' </summary>
        Public Function GetLicense() As Boolean

            Dim outdata = dcloud.Connect(UserName, Pass, actCode, ProductCodeToMatch)

            outdata = dcloud.aes.DecryptString(outdata)

            ' Expected reply layout: status|timestamp|order date|product code|comma list of
            ' modules|network mode|days left.
            Dim oData = outdata.Split("|")
            If oData(0).ToUpper = "OK" Then


                ' On a parse failure TryParse leaves the field at Date.MinValue rather than
                ' keeping the old value.
                Date.TryParse(oData(1), TimeStamp)
                Date.TryParse(oData(2), OrderDate)

                TimeDX = TimeStamp

                Dim info = oData(2)
                Dim prodCode = oData(3)
                ' Parses as (prodCode = ProductCodeToMatch) = False, so a mismatch returns False
                ' before any module is touched.
                If prodCode = ProductCodeToMatch = False Then Return False

                Dim maxind = oData.GetUpperBound(0)

                ' Fields 5 and 6 are optional and converted implicitly from text; if field 5 fails
                ' to convert, DaysLeft also keeps its previous value.
                Try
                    IsNetWork = oData(5)
                    DaysLeft = oData(6)
                Catch ex As Exception

                End Try


                Dim strmods = oData(4).Split(",")
                Dim modlist As New List(Of String)
                If strmods IsNot Nothing Then
                    Dim maxj = strmods.Length - 1
                    For i = 0 To maxj

                        modlist.Add(strmods(i))

                    Next
                End If

                ' Clearing every flag first means a module missing from the reply ends up
                ' disabled. For example, "Helicals,FEM" leaves only indices 0 and 5 active. Names
                ' must match exactly, including case.
                DeactAll()
                For Each mm In Modules
                    If modlist.Contains(mm.Name) Then mm.IsActive = True

                Next

                Return True

            Else
                ' On a failed status the third field carries the server's message; the Try hides
                ' the index error when the reply has fewer fields.
                Try
                    MsgBox(oData(2), MsgBoxStyle.OkOnly, MyProgName + ": License Error")
                Catch ex As Exception
                End Try
                Return False
            End If

        End Function
        Public Sub DeactAll()
            For Each mdl In Modules
                mdl.IsActive = False
            Next
        End Sub

        ''' <summary>
        ''' The order of this list sets the indices that ModuleIsActive uses, so adding or
        ''' reordering names shifts every caller's index.
        ''' </summary>
        Public Sub SetMods()

            ProductCodeToMatch = "Helix25"

            Modules.Clear()
            Dim ModList As New List(Of String)
            ModList.Add("Helicals")
            ModList.Add("Lateral")
            ModList.Add("DeepFND")
            ModList.Add("PileGroups")
            ModList.Add("PileRafts")
            ModList.Add("FEM")
            ModList.Add("PileCapDesign")


            For Each m In ModList
                Dim mx As New ModuleCondition With {.Name = m}
                Modules.Add(mx)

            Next

        End Sub

        Public Sub SaveToFile24(ByRef EncryptList As List(Of List(Of String)))
            Dim myfile As String
            myfile = GeneralDirectory & Fname24
            SaveToFile24(myfile, EncryptList)


        End Sub
        ''' <summary>
        ''' Writes one encrypted line per row; a row with all three fields non-empty is stored as
        ''' "a,b,c", and any other row as an encrypted single space, so line positions stay aligned
        ''' with row positions.
        ''' </summary>
        Public Sub SaveToFile24(ByRef MyFile As String, ByRef EncryptList As List(Of List(Of String)))

            Try
                ' Closes number 181 first in case an earlier read or write left it open, since
                ' FileOpen would fail on a number that is still in use.
                FileClose(181)
            Catch ex As Exception

            End Try

            Try


                FileOpen(181, MyFile, OpenMode.Output)


                For i = 0 To EncryptList.Count - 1

                    ' Every row needs at least three items; a shorter row raises an error that the
                    ' Catch turns into a closed, partly written file.
                    If EncryptList(i)(0) <> "" And EncryptList(i)(1) <> "" And EncryptList(i)(2) <> "" Then
                        WriteLine(181, dcloud.aes.EncryptToString(EncryptList(i)(0) & "," & EncryptList(i)(1) & "," & EncryptList(i)(2)))
                    Else
                        WriteLine(181, dcloud.aes.EncryptToString(" "))

                    End If


                Next

                FileClose(181)

            Catch ex As Exception
                FileClose(181)

            End Try


        End Sub


        Public Sub SaveToFile()
            Dim myfile As String
            myfile = GeneralDirectory & Fname
            SaveToFile(myfile)


        End Sub

        ''' <summary>
        ''' Stores exactly three lines in a fixed order (user name, password, activation code),
        ''' which ReadFromFile reads back by position.
        ''' </summary>
        Public Sub SaveToFile(ByRef MyFile As String)

            Try
                FileClose(181)
            Catch ex As Exception

            End Try

            Try


                FileOpen(181, MyFile, OpenMode.Output)

                If UserName <> "" Then
                    WriteLine(181, dcloud.aes.EncryptToString(UserName))
                Else
                    ' An empty value is saved as an encrypted space, so on reading it decrypts to
                    ' " " instead of staying empty.
                    WriteLine(181, dcloud.aes.EncryptToString(" "))

                End If
                If Pass <> "" Then
                    WriteLine(181, dcloud.aes.EncryptToString(Pass))
                Else
                    WriteLine(181, dcloud.aes.EncryptToString(" "))
                End If
                If actCode <> "" Then
                    WriteLine(181, dcloud.aes.EncryptToString(actCode))
                Else
                    WriteLine(181, dcloud.aes.EncryptToString(" "))
                End If


                FileClose(181)

            Catch ex As Exception
                FileClose(181)

            End Try

        End Sub

        Public Sub ReadFromFile24()
            If My.Computer.FileSystem.FileExists(GeneralDirectory & DXremote.Fname) = True Then
                Dim myfile As String
                myfile = GeneralDirectory & Fname24
                ReadFromFile24(myfile)

            End If


        End Sub
        Public Sub ReadFromFile24(ByRef MyFile As String)

            Try
                FileClose(181)
            Catch ex As Exception

            End Try
            Try
                EncrList.Clear()
                FileOpen(181, MyFile, OpenMode.Input)

                Dim line As String = ""
                Do
                    line = LineInput(181)
                    ' WriteLine wraps each string in double quotes, so these are stripped before
                    ' decryption.
                    line = line.Replace("""", "")
                    Dim rr As String = ""
                    ' Decryption is skipped only when the stored line is itself a single space.
                    If line <> " " Then
                        rr = dcloud.aes.DecryptString(line)
                    End If
                    Dim Data = Split(rr, ",")
                    Dim lsdt As New List(Of String)
                    If Data(0) <> "" And Data(0) <> " " Then lsdt.Add(Data(0))
                    If Data(1) <> "" And Data(1) <> " " Then lsdt.Add(Data(1))
                    If Data(2) <> "" And Data(2) <> " " Then lsdt.Add(Data(2))

                    EncrList.Add(lsdt)

                Loop Until line Is Nothing

                FileClose(181)
            Catch ex As Exception
                FileClose(181)

            End Try
        End Sub


        Public Sub ReadFromFile()
            Dim myfile As String
            If My.Computer.FileSystem.FileExists(GeneralDirectory & DXremote.Fname) = True Then
                myfile = GeneralDirectory & Fname
                ReadFromFile(myfile)

            End If


        End Sub

        Public Sub ReadFromFile(ByRef MyFile As String)

            Try
                FileClose(181)
            Catch ex As Exception

            End Try


            Try

                ' The file must hold at least three lines; a shorter file throws in LineInput and
                ' leaves the fields that were not yet assigned unchanged.
                FileOpen(181, MyFile, OpenMode.Input)

                Dim line1 As String = LineInput(181)
                Dim line2 As String = LineInput(181)
                Dim line3 As String = LineInput(181)
                line1 = line1.Replace("""", "")
                If line1 <> " " Then UserName = dcloud.aes.DecryptString(line1)
                line2 = line2.Replace("""", "")
                If line2 <> " " Then Pass = dcloud.aes.DecryptString(line2)
                line3 = line3.Replace("""", "")
                If line3 <> " " Then actCode = dcloud.aes.DecryptString(line3)

                FileClose(181)
            Catch ex As Exception

                FileClose(181)

            End Try


        End Sub
        ''' <summary>
        ''' Positions follow SetMods: 6 gives PileCapDesign's flag, and 7 or more gives False
        ''' instead of an error.
        ''' </summary>
        Public Function ModuleIsActive(ByRef Indx As Integer) As Boolean

            If Indx > Modules.Count - 1 Then

                Return False

            Else

                Return Modules(Indx).IsActive

            End If


        End Function

    End Class


    Public Class ModuleCondition

        Public Name As String
        Public IsActive As Boolean

        ''' <summary>
        ''' Text form of the flag, giving "active" or "disabled".
        ''' </summary>
        Public Function IsActiveText() As String
            If IsActive = True Then
                Return "active"
            Else
                Return "disabled"
            End If

        End Function

    End Class

End Module
