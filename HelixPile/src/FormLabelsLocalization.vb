''' <summary>
''' Holds the localized labels for one control: its name, type, tag, text, description, and
''' screen-tip caption and description. Each property is a plain read and write of its field with no
''' checks, and every field starts as an empty string rather than Nothing.
''' FormLabelsLocalizationSet.AddControl fills these records. Only the seven-argument overload sets
''' the two screen-tip fields, so records added through the five-argument overload keep an empty
''' caption and an empty tip description.
''' </summary>
Public Class FormLabelsLocalization

    Private _controlName As String = ""
    Private _controlType As String = ""
    Private _controlTag As String = ""
    Private _controlText As String = ""
    Private _controlDescription As String = ""
    Private _controlTipCaption As String = ""
    Private _controlTipDescription As String = ""

    Public Property ControlName() As String
        Get
            Return _controlName
        End Get
        Set(value As String)
            _controlName = value
        End Set
    End Property
    Public Property ControlType() As String
        Get
            Return _controlType
        End Get
        Set(value As String)
            _controlType = value
        End Set
    End Property
    Public Property ControlTag() As String
        Get
            Return _controlTag
        End Get
        Set(value As String)
            _controlTag = value
        End Set
    End Property

    Public Property ControlText() As String
        Get
            Return _controlText
        End Get
        Set(value As String)
            _controlText = value
        End Set
    End Property
    Public Property ControlDescription() As String
        Get
            Return _controlDescription
        End Get
        Set(value As String)
            _controlDescription = value
        End Set
    End Property

    Public Property ControlTipCaption() As String
        Get
            Return _controlTipCaption
        End Get
        Set(value As String)
            _controlTipCaption = value
        End Set
    End Property


    Public Property ControlTipDescription() As String
        Get
            Return _controlTipDescription
        End Get
        Set(value As String)
            _controlTipDescription = value
        End Set
    End Property
End Class
