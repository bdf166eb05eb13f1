'The Pilot project browser: only its test record is called (FRM_Main's batch import of the static tests)
Public Class FRM_pilotprojectbrowser
    Inherits System.Windows.Forms.Form

    'One static load test of a Pilot database: its ID, test number, modifier and project number
    Public Class TestRecord
        Public ID As Integer
        Public TestFolder As String = ""
        Public LabNumber As String = ""
        Public ProjectNumber As String = ""
    End Class
End Class
