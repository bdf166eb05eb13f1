' Extends the Helical_Pile class with integer construction-method codes, fin and subsection lists,
' and a routine that writes the whole pile as one nested HelicalPile XML element. The writer emits
' scalar settings as child elements, then a SubSections block built from Li, then a
' StageParameters block indexed by the IsActive array. Protection, stiffness, length and bell
' settings follow, then the fin list through its own shared writer, and the construction codes
' last. The caller owns the XmlWriter and must have it at a point where an element may start;
' every element opened here is closed again before returning.
Option Explicit On
Imports HelixElevation
Imports HelixLeads
Imports SectionPile
Imports CapacityPMT
Imports System.Security.Claims
Imports ShearWall
Imports Connection
Imports CBIOS4NET
Imports FoundationPier
Imports HelixCapacity_old
Imports System.Windows.Forms.VisualStyles.VisualStyleElement.Menu
Imports Microsoft.Office.Interop.Word
Imports System.Reflection
Imports Microsoft.Office.Interop
Imports CBIOS.Tools
Imports System.Text.Json
Imports DeepExCloud
Imports OpenTK.Graphics.OpenGL
Imports DeepExComun
Imports System.Data.SqlClient
Imports DeepExDB
Imports DevExpress.Data.Browsing
Imports DeepExLinkCsharp
Partial Module MOD_Helical
    Partial Public Class Helical_Pile
        Public GeneralType As Integer = 0 'Define cuando se considera redundante en el prgrama 1=Timber,2=Micropile
        ''' <summary>
        ''' Starts empty rather than Nothing, so WriteToXML can read Li.Count directly; an empty
        ''' list gives an upper index of -1 and no SubSectionInput elements.
        ''' </summary>
        Public Li As List(Of Lsection) = New List(Of Lsection)
        Public LrcONLY As Double = 0
        Public MyTipPlate As New HelicPlatePositioned
        Public PileTipPlugCondition As Integer = 0
        ''' <summary>
        ''' Initialized to an empty list so the shared fin writer is handed a list object even when
        ''' no fins were added.
        ''' </summary>
        Public MyFins As List(Of PileFinModule.PileFinArrangement) = New List(Of PileFinModule.PileFinArrangement)
        ''' <summary>
        ''' These integer codes default to 0 and are written at the end of the HelicalPile element
        ''' as their decimal text.
        ''' </summary>
        Public BottomCleanOutMethod As Integer = 0
        Public ConcretePlacementMethod As Integer = 0
        Public ConstructionCodeMethod As Integer = 0
        Public DeepFoundationTypeCode As Integer = 0
        Public DisplacementLocation As Integer = 0
        Public DriveSequenceCode As Integer = 0
        Public DriveSequence2Code As Integer = 0
        Public PileTipTreatment As Integer = 0
        Public DrillingFluid As Integer = 0

        ''' <summary>
        ''' ID becomes the element's ID attribute. Non-string values are turned into text by Visual
        ''' Basic's implicit conversion, so Booleans appear as True or False and Doubles follow the
        ''' current culture's number format.
        ''' </summary>
        Public Sub WriteToXML(ByRef w As Xml.XmlWriter, ByRef ID As String)

            w.WriteStartElement("HelicalPile")
            w.WriteAttributeString("ID", ID)

            w.WriteElementString("Name", Me.Name)

            w.WriteElementString("IncludeShaftFriction", Me.IncludeShaftFriction)
            w.WriteElementString("ShaftIsGrouted", Me.ShaftIsGrouted)
            w.WriteElementString("ShaftGroutDiameter", Me.ShaftGroutDiameter)
            w.WriteElementString("GeneralType", Me.GeneralType)

            w.WriteElementString("Type", Me.Type)
            w.WriteElementString("Index", Me.Index)


            w.WriteElementString("Z", Me.Z)
            w.WriteElementString("X", Me.X)
            w.WriteElementString("Y", Me.Y)


            w.WriteElementString("AllowTension", Me.AllowTension)
            w.WriteElementString("IsPile", Me.IsPile)
            w.WriteElementString("IsPermanent", Me.IsPermanent)

            w.WriteElementString("PileInstallMethod", Me.PileInstallMethod)
            w.WriteElementString("PrecastTypeDriven", Me.PrecastTypeDriven)
            w.WriteElementString("PileDriveConditions", Me.PileDriveConditions)

            w.WriteElementString("PileTipPlugCondition", Me.PileTipPlugCondition)

            w.WriteElementString("GeneralType", Me.GeneralType)
            w.WriteElementString("isHelical", Me.IsHelical)

            Dim n As Integer
            ' n is the last index, not the count. With three sections n = 2, the SubSections ID
            ' attribute reads 2, and the loop writes IDs 0, 1 and 2.
            n = Me.Li.Count - 1


            w.WriteStartElement("SubSections")
            w.WriteAttributeString("ID", n)


            For i = 0 To n
                w.WriteStartElement("SubSectionInput")
                w.WriteAttributeString("ID", i)
                ' An error while reading a section's values is swallowed, so that element may hold
                ' only the fields written before the error. The WriteEndElement below still runs,
                ' which keeps the nesting balanced.
                Try
                    w.WriteElementString("NonHelicalINdexes", Me.Li(i).NonHelicalIndex)
                    w.WriteElementString("IsTampered", Me.Li(i).IsTampered)

                    w.WriteElementString("previousSection", Me.Li(i).PreviousSection)

                    w.WriteElementString("Li.dL", Me.Li(i).dL)
                    w.WriteElementString("Li.Lf", Me.Li(i).Lf)
                    w.WriteElementString("Li.Li", Me.Li(i).Li)
                Catch ex As Exception

                End Try

                w.WriteEndElement()
            Next

            w.WriteEndElement() 'End Sub sections

            ' The stage count comes from the upper bound of IsActive. IsPrestressed and Prestress
            ' are read with the same index, so each needs at least as many entries; otherwise the
            ' loop throws part way through, and nothing here catches it.
            n = Me.IsActive.GetUpperBound(0)
            ' Stores the upper bound, for example 4 for a five-stage array, which matches the
            ' StageParameters ID attribute.
            w.WriteElementString("Stages", n)
            w.WriteStartElement("StageParameters")
            w.WriteAttributeString("ID", n)

            For i = 0 To n
                w.WriteStartElement("StageInput")
                w.WriteAttributeString("ID", i)
                w.WriteElementString("IsActive", Me.IsActive(i))
                w.WriteElementString("IsPrestressed", Me.IsPrestressed(i))
                w.WriteElementString("Prestress", Me.Prestress(i))
                w.WriteEndElement()
            Next
            w.WriteEndElement() 'End all Stages

            w.WriteElementString("UseProtection", Me.UseProtection)
            w.WriteElementString("Tgalvanize", Me.Tgalvanize)
            w.WriteElementString("ProtectionType", Me.ProtectionType)

            w.WriteElementString("Angle", Me.Angle)
            w.WriteElementString("AnglePlan", Me.AnglePlan)


            w.WriteElementString("EI", Me.EI)
            w.WriteElementString("EA", Me.EA)
            w.WriteElementString("S", Me.S)


            w.WriteElementString("Lfree", Me.Lfree)
            w.WriteElementString("Lexternal", Me.Lexternal)
            w.WriteElementString("LrcONLY", Me.LrcONLY)
            w.WriteElementString("Lfix", Me.Lfix)
            w.WriteElementString("Rfix", Me.Rfix)
            w.WriteElementString("LuH", Me.LuH)
            w.WriteElementString("LuV", Me.LuV)
            w.WriteElementString("UseCustomUnbraced", Me.UseCustomUnbraced)
            w.WriteElementString("UnbracedMainShaftDoNotUse", Me.UnbracedMainShaftDoNotUse)

            w.WriteElementString("kUnbraced", Me.kUnbraced)

            w.WriteElementString("ShaftGroutLimitLength", Me.ShaftGroutLimitLength)
            w.WriteElementString("ShaftGrout_Offset", Me.ShaftGrout_Offset)
            w.WriteElementString("UseBelledCaisson", Me.UseBelledCaisson)
            w.WriteElementString("BelledDiam", Me.BelledDiam)
            w.WriteElementString("BelledTbase", Me.BelledTbase)
            w.WriteElementString("BelledHeight", Me.BelledHeight)
            w.WriteElementString("IsNotRedundant", Me.IsNotRedundant)

            ' Fins are written by the shared list writer, given the item and container element
            ' names to use.
            PileFinModule.PileFinArrangement.WriteListXML(w, Me.MyFins, "FinArrange", "MyFins")

            ' New XML fields for missing Input parameters
            w.WriteElementString("BottomCleanOutMethod", Me.BottomCleanOutMethod.ToString())
            w.WriteElementString("ConcretePlacementMethod", Me.ConcretePlacementMethod.ToString())
            w.WriteElementString("ConstructionCodeMethod", Me.ConstructionCodeMethod.ToString())
            w.WriteElementString("DeepFoundationTypeCode", Me.DeepFoundationTypeCode.ToString())
            w.WriteElementString("DisplacementLocation", Me.DisplacementLocation.ToString())
            w.WriteElementString("DriveSequenceCode", Me.DriveSequenceCode.ToString())
            w.WriteElementString("DriveSequence2Code", Me.DriveSequence2Code.ToString())
            w.WriteElementString("PileTipTreatment", Me.PileTipTreatment.ToString())
            w.WriteElementString("DrillingFluid", Me.DrillingFluid)

            ' Each Start call above has a matching End, so this one closes the HelicalPile element
            ' opened at the top.
            w.WriteEndElement() 'Ends Helicalpile

        End Sub

    End Class


End Module
