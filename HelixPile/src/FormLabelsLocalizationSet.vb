''' <summary>
''' Collects the localized control labels for one form in a dictionary keyed by control name. The
''' key lookup uses the dictionary's default comparer, so it is exact and case-sensitive. Each
''' AddControl overload builds a fresh FormLabelsLocalization and either adds it or overwrites any
''' entry with the same name, so the last call wins for the whole record. For example, re-adding
''' "OkButton" through the five-argument overload replaces a record that had screen-tip text with
''' one whose tip fields are empty. GetFormLabelsLocalizationByName returns Nothing for an unknown
''' name instead of throwing. The form name is stored at construction and is not read back here, and
''' FormTitle is a separate property that stays Nothing until it is set.
''' </summary>
Public Class FormLabelsLocalizationSet

    Private _formName As String
    Private _formTitle As String

    Private _formLabelsLocalizationList As Dictionary(Of String, FormLabelsLocalization)

    Public Sub New(ByVal formName As String)
        Me._formName = formName
        Me._formLabelsLocalizationList = New Dictionary(Of String, FormLabelsLocalization)
    End Sub

    Public Sub AddControl(ByVal controlName As String, ByVal controlType As String,
                          ByVal controlText As String, ByVal controlDescription As String, ByVal controlTag As String)
        Dim control As New FormLabelsLocalization
        control.ControlName = controlName
        control.ControlType = controlType

        control.ControlText = controlText
        control.ControlDescription = controlDescription

        control.ControlTag = controlTag

        If Me._formLabelsLocalizationList.ContainsKey(controlName) Then
            Me._formLabelsLocalizationList(controlName) = control
        Else
            Me._formLabelsLocalizationList.Add(controlName, control)
        End If
    End Sub

    Public Sub AddControl(ByVal controlName As String, ByVal controlType As String,
                          ByVal controlText As String, ByVal controlDescription As String, ByVal controlTag As String,
                          ByVal screenTipCaption As String, ByVal screenTipDescription As String)
        Dim control As New FormLabelsLocalization
        control.ControlName = controlName
        control.ControlType = controlType

        control.ControlText = controlText
        control.ControlDescription = controlDescription

        control.ControlTag = controlTag

        control.ControlTipCaption = screenTipCaption
        control.ControlTipDescription = screenTipDescription

        If Me._formLabelsLocalizationList.ContainsKey(controlName) Then
            Me._formLabelsLocalizationList(controlName) = control
        Else
            Me._formLabelsLocalizationList.Add(controlName, control)
        End If
    End Sub

    Public Function GetFormLabelsLocalizationByName(ByVal controlName As String) As FormLabelsLocalization
        Dim control As FormLabelsLocalization
        If Me._formLabelsLocalizationList.ContainsKey(controlName) Then
            control = Me._formLabelsLocalizationList(controlName)
        Else
            control = Nothing
        End If
        Return control
    End Function

    Public Property FormTitle() As String
        Get
            Return _formTitle
        End Get
        Set(value As String)
            _formTitle = value
        End Set
    End Property

End Class
