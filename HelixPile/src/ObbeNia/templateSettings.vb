Imports System.IO
Imports System.Xml.Serialization

Namespace ObbeNia
Public Class templateSettings

    Public Sub New()
    End Sub

    ''' <summary>
    ''' Το όνομα (description) του συγκεκριμένου template
    ''' </summary>
    ''' <returns></returns>
    Public Property name As String

    ''' <summary>
    ''' Το όνομα του αρχείου που προσδιορίζει το συγκεκριμένο template
    ''' </summary>
    ''' <returns></returns>
    Public Property assosiatedFilename As String

    ''' <summary>
    ''' Το layout που περιέχει το συγκεκριμένο template
    ''' </summary>
    ''' <returns></returns>
    Public Property layoutUsed As String = ""

    ''' <summary>
    ''' ΠεριέχEi την έκδοση του υπολογιστικού πακέτου που δημιουργήθηκε
    ''' </summary>
    ''' <returns></returns>
    Public Property createdWithVersion As Integer

    ''' <summary>
    ''' True αν ειναι template του model space
    ''' </summary>
    ''' <returns></returns>
    Public Property isModelSpaceTemplate As Boolean = False

    ''' <summary>
    ''' 0 αν το συγκεκριμένο template έχει φτιαχτεί με mm 
    ''' </summary>
    ''' <returns></returns>
    Public Property creationUnits As Integer

    ''' <summary>
    ''' Ο τύπος του template (δες σταθερές στο αρχείο constants)
    ''' 
    ''' </summary>
    ''' <returns></returns>
    Public Property type As Integer = TEMPLATE_TYPE_FULL
    ''' <summary>
    ''' Το αριστερό όριο του viewport που προσδιορίζει το παράθυρο
    ''' </summary>
    ''' <returns></returns>
    Public Property viewportLeft As Double
    ''' <summary>
    ''' Το κάτω όριο του viewport που προσδιορίζει το παράθυρο
    ''' </summary>
    ''' <returns></returns>
    Public Property viewportBottom As Double
    ''' <summary>
    ''' To πλάτος του template
    ''' </summary>
    ''' <returns></returns>
    Public Property viewportWidth As Double
    ''' <summary>
    ''' Το ύψος του template
    ''' </summary>
    ''' <returns></returns>
    Public Property viewportHeight As Double

    ''' <summary>
    ''' Ο ονομαστικός ορισμός του template ο οποίος περιέχει την κλίμακα
    ''' </summary>
    ''' <returns></returns>
    Public Property nominalScale As Double

    ''' <summary>
    ''' Ο λόγος του μεγέθους του template σε σχέση με το μέγεθος του χαρτιού        
    ''' </summary>
    ''' <returns></returns>
    Public Property paperToRealRatio As Double = 9

    ''' <summary>
    ''' Το πλάτος του χαρτιού
    ''' </summary>
    ''' <returns></returns>
    Public Property paperWidth As Double = 359

    ''' <summary>
    ''' Το ύψος του χαρτιού
    ''' </summary>
    ''' <returns></returns>
    Public Property paperHeight As Double = 195


    ''' <summary>
    ''' Περιθωριο αριστερά και δεξία
    ''' </summary>
    ''' <returns></returns>
    Public Property paperMarginX As Double = 17

    ''' <summary>
    ''' Περιθώριο πάνω και κάτω
    ''' </summary>
    ''' <returns></returns>
    Public Property paperMarginY As Double = 17

    ''' <summary>
    ''' True αν το template περιέχει επισήμανση της κλίμακας
    ''' </summary>
    ''' <returns></returns>
    Public Property labelScaleUse As Boolean = True
    ''' <summary>
    ''' Το "x" της επισήμανσης της κλίμακας
    ''' </summary>
    ''' <returns></returns>
    Public Property labelScalePosX As Double
    ''' <summary>
    ''' Το "y" της επισήμανσης της κλίμακας
    ''' </summary>
    ''' <returns></returns>
    Public Property labelScalePosY As Double
    ''' <summary>
    ''' Το μέγεθος του χαρακτήρα της επισήμανσης κλίμακας
    ''' </summary>
    ''' <returns></returns>
    Public Property labelScaleFontSize As Double = 5


    ''' <summary>
    ''' True αν το template περιέχει επισήμανση με τον αριθμό σελίδας/συνολικό αριθμό σελίδων
    ''' </summary>
    ''' <returns></returns>
    Public Property labelPageCounterUse As Boolean = True

    ''' <summary>
    ''' Το "x" της επισήμανσης με τον αριθμό σελίδας/συνολικό αριθμό σελίδων
    ''' </summary>
    ''' <returns></returns>
    Public Property labelPageCounterPosX As Double
    ''' <summary>
    ''' Το "y" της επισήμανσης με τον αριθμό σελίδας/συνολικό αριθμό σελίδων
    ''' </summary>
    ''' <returns></returns>
    Public Property labelPageCounterPosY As Double
    ''' <summary>
    ''' Το μέγεθος του χαρακτήρα της επισήμανσης με τον αριθμό σελίδας/συνολικό αριθμό σελίδων
    ''' </summary>
    ''' <returns></returns>
    Public Property labelPageCounterFontSize As Double = 5


    Friend Function getInfoText() As String

        Return name & vbCrLf &
         " Associated filename: " & assosiatedFilename &
            vbCrLf
    End Function

    Friend Function clone() As templateSettings
        Return MemberwiseClone()
    End Function

    Friend Function exportXML(fileName As String) As Boolean
        Try

            If File.Exists(fileName) Then
                If File.Exists(fileName & ".bak") Then
                    File.Delete(fileName & ".bak")
                End If
                File.Move(fileName, fileName & ".bak")
            End If


            Dim x As New XmlSerializer(Me.GetType())
            Dim writer As New StreamWriter(fileName)
            x.Serialize(writer, Me)
            writer.Close()
            Return True
        Catch ex As Exception
            Return False
        End Try

    End Function
    Friend Function importFromXML(fileName As String) As templateSettings
        Try

            Dim x As New XmlSerializer(Me.GetType())
            Dim reader As New StreamReader(fileName)
            Dim i As templateSettings = x.Deserialize(reader)
            reader.Close()

            Return i
        Catch ex As Exception
            Return Nothing
        End Try

    End Function

    Public Const TEMPLATE_TYPE_ONLEFTSIDE As Integer = 0
    Public Const TEMPLATE_TYPE_ONRIGHTSIDE As Integer = 1
    Public Const TEMPLATE_TYPE_FULL As Integer = 2


End Class
End Namespace
