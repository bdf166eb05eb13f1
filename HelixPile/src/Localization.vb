' Translates a Windows Forms form's captions from an XML file. The public applyLanguage loads the
' file, finds root/GUI/<form name> and sets the form's Text from its text attribute. It then
' passes each named child control and the element of the same name to the private overload, which
' recurses through nested controls. createXMLNode builds a skeleton document from the form's name
' and current text and returns the form's element.
Imports System.Xml

Public Class Localization
    Public Shared language As String = ""
    Private Shared Sub applyLanguage(ByRef a As Control, ByRef b As XmlNode)
        ' A missing or empty text attribute keeps the control's current text.
        Dim bt As XmlNode = b.Attributes.GetNamedItem("text")
        If bt IsNot Nothing Then
            If bt.Value <> "" Then
                a.Text = bt.Value
            End If
        End If
        For Each c As Control In a.Controls
            Dim bc As XmlNode = b.SelectSingleNode(c.Name)
            If bc IsNot Nothing Then
                applyLanguage(c, bc)
            End If
        Next
    End Sub

    Public Shared Sub applyLanguage(ByRef form As Form, ByRef fileName As String)
        Try
            Dim xD As New XmlDataDocument
            xD.Load(fileName)
            ' If root or GUI is absent, the resulting exception is caught below, leaving the form
            ' unchanged.
            Dim xN As XmlNode = xD.SelectSingleNode("root").SelectSingleNode("GUI").SelectSingleNode(form.Name)
            If xN IsNot Nothing Then
                Dim bt As XmlNode = xN.Attributes.GetNamedItem("text")
                If bt IsNot Nothing Then
                    If bt.Value <> "" Then
                        form.Text = bt.Value
                    End If
                End If
                For Each cc As Control In form.Controls
                    ' Controls with an empty name are skipped, since the name is used as the
                    ' lookup path.
                    If cc.Name <> "" Then
                        Dim f As XmlNode = xN.SelectSingleNode(cc.Name)
                        If f IsNot Nothing Then
                            applyLanguage(cc, f)
                        End If
                    End If
                Next
            End If
        Catch ex As Exception

        End Try
    End Sub
    Private Shared Function addXMLNode(ByRef a As XmlNode, ByRef b As Control)

    End Function
    Public Shared Function createXMLNode(ByRef form As Form) As XmlNode
        Try
            Dim xD As New XmlDataDocument
            ' For example, a form named Form1 with text Main gives <root><GUI><Form1
            ' text='Main'></Form1></GUI></root>.
            xD.InnerXml = "<root><GUI><" & form.Name & " text='" & form.Text & "'></" & form.Name & "></GUI></root>"
            Dim xN As XmlNode = xD.SelectSingleNode("root").SelectSingleNode("GUI").SelectSingleNode(form.Name)
            For Each cc As Control In form.Controls
                addXMLNode(xN, cc)
            Next
            Return xN
        Catch ex As Exception
            ' Any failure, such as unparsable markup, yields Nothing.
            Return Nothing
        End Try

    End Function

End Class
