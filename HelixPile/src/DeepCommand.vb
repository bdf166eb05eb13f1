''' <summary>
''' Holds one toggle command's name and checked flag, plus an optional late-bound button and an
''' optional ToolStripButton that display that flag. SetStatus is the only method that pushes the
''' flag to the controls: an Elegant.Ui.Button gets it through SetIsChecked, any other button object
''' gets it through Checked, and the tool strip button gets it through Checked. SetName, SetButton
''' and SetTool only store their values, so a newly attached control shows the new state only after
''' the next SetStatus call. ToString gives text such as "PushDraw --&gt; True".
''' </summary>
Public Class DeepCommand
    Private _name As String
    Private _status As Boolean

    Private _button As Object
    Private _tool As System.Windows.Forms.ToolStripButton

    Public Sub New()

    End Sub

    Public Sub New(ByVal name As String, ByVal status As Boolean, ByRef button As Object, ByRef tool As System.Windows.Forms.ToolStripButton)
        Me._name = name
        Me._status = status
        Me._button = button
        Me._tool = tool
    End Sub

    Public Sub SetName(ByVal name As String)
        Me._name = name
    End Sub

    Public Function GetName() As String
        Return Me._name
    End Function

    Public Sub SetStatus(ByVal status As Boolean)
        Me._status = status
        If Not IsNothing(Me._button) Then
            If TypeOf (Me._button) Is Elegant.Ui.Button Then
                Me._button.SetIsChecked = status
            Else
                Me._button.Checked = status
            End If
        End If
        If Not IsNothing(Me._tool) Then
            Me._tool.Checked = status
        End If
    End Sub

    Public Function GetStatus() As Boolean
        Return Me._status
    End Function

    Public Sub SetButton(ByRef button As Object)
        Me._button = button
    End Sub

    Public Sub SetTool(ByRef tool As System.Windows.Forms.ToolStripButton)
        Me._tool = tool
    End Sub

    Public Overrides Function ToString() As String
        Return Me._name & " --> " & Me._status.ToString
    End Function
End Class
