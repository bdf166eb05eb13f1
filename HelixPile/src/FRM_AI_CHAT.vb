' Runs an assistant chat window: it sends prompts through the MOD_AI_Chat_Client controller, polls
' that controller for the reply, and re-renders the whole conversation with avatar pictures in the
' margins. Every send path follows the same order. It appends a line to conversationHistory, which
' saves the JSON file and redraws. Then it calls controller.SendMessage_Query and, if the
' connection succeeded, calls getmessage to block and poll. Each reply goes through
' AssistandAppendMessage, which tries to read a fenced JSON array of soil parameters and apply
' them to the current design section's layers. It writes them back only after the user accepts
' FRM_SoilComparison.
Imports System.Text.Json
Imports System.Threading
Imports System.IO
Imports Newtonsoft.Json.Linq
Imports System.Text.RegularExpressions
Imports System.Globalization
Imports HelixPile.MOD_AI_Chat_Client

Public Class FRM_AI_CHAT

    Public instructions As String
    ''' <summary>
    ''' Set to True by AssistandAppendMessage whenever a reply is handled; nothing in this form sets
    ''' it back to False.
    ''' </summary>
    Public goteninfo As Boolean = False
    ''' <summary>
    ''' Shared client for every send path: SendMessage_Query starts a request, CouldNotConnect and
    ''' messagereturned report its outcome, and get_messages is polled by getmessage.
    ''' </summary>
    Public controller As New MOD_AI_Chat_Client
    ''' <summary>
    ''' One ToolTip instance shared by all avatar pictures; DisplayPictures registers each picture
    ''' with its message timestamp.
    ''' </summary>
    Public MessageTooltip As New ToolTip
    ''' <summary>
    ''' Timestamp of the last reply accepted by getmessage; a polled response carrying this same
    ''' timestamp is treated as not yet new.
    ''' </summary>
    Public ReicievedMessageTime As DateTime = DateTime.Now
    ''' <summary>
    ''' Copied from the forecasting settings in SentInitial; when True, proposed Su values are
    ''' limited against the originals using ToleranceSoilMaxRatio before the comparison dialog
    ''' opens.
    ''' </summary>
    Dim SoilAdjustmentTolerance As Boolean = False
    ''' <summary>
    ''' Stays at this default unless the settings dialog in SentInitial is accepted.
    ''' </summary>
    Dim ToleranceSoilMaxRatio As Double = 17

    ''' <summary>
    ''' Single source for everything shown in ChatHistoryBox and the margins; every append saves it
    ''' whole to disk and triggers a full redraw.
    ''' </summary>
    Private conversationHistory As New List(Of GPT_Message)
    ''' <summary>
    ''' Appended directly to the folder path built in LoadChatHistory and SaveChatHistory to form
    ''' the history file name.
    ''' </summary>
    Private fileString As String = "ChatHistory_GPT_Engineer_Document_Search_Index.txt"
    Private VerticalModeTitle As String = ""
    ''' <summary>
    ''' Avatar PictureBoxes created for the current render; DisplayChatHistory empties it before
    ''' rebuilding the text.
    ''' </summary>
    Private VerticalModeMessage As List(Of PictureBox) = New List(Of PictureBox)

    ''' <summary>
    ''' Order matters: history is loaded before the button checks so checkforvisibilitybuttons sees
    ''' the restored message count, and SentInitial runs last because it shows the form and may
    ''' block in ShowDialog, so constructing this form can start a modal chat session.
    ''' </summary>
    Sub New()
        ' This call is required by the designer
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        If Locked = True Then
            ' Disables every input path before anything else, so the later setup cannot enable
            ' sending while Locked is True.
            lockAICHAT()
        End If
        createtooltips()
        ' Try to load any existing chat history
        LoadChatHistory()
        checkforvisibilitybuttons()
        If AnalysisCheckEnabled Then
            SaveTrainButton.Visible = True
        Else
            SaveTrainButton.Visible = True
        End If

        ' Both buttons are labelled with AssistantTitle, which SendMessageWallSelect also echoes
        ' into the chat.
        SecondaryButton.Text = AssistantTitle
        PrimaryButton.Text = AssistantTitle
        SelectCHat()
        ' Runs inside the constructor, so the settings dialog appears as soon as the form is
        ' created.
        SentInitial()
    End Sub

    ''' <summary>
    ''' Opens the forecasting settings for a fresh soil profile. On acceptance it copies the Su
    ''' tolerance settings and turns the profile into a prompt with CreateMessage. If that prompt is
    ''' non-empty, it sends the prompt and reopens the form modally. Any cancel or empty prompt
    ''' leaves the form hidden.
    ''' </summary>
    Sub SentInitial()
        WelcomeOverlayPanel.Visible = False
        ' Makes the chat visible behind the settings dialog while the user fills it in.
        Show()
        Dim soilprofile As New SoilParametersGeneration
        Dim form As New FRM_ForeCastingSettings(soilprofile)
        If form.GetVals Then
            SoilAdjustmentTolerance = soilprofile.ControlSuWithinToleranceValues
            ToleranceSoilMaxRatio = soilprofile.ToleranceForSuGoodData
            Dim modelo As String = soilprofile.CreateMessage
            If Not modelo = "" Then
                ' This exact command is passed as addparttext with an empty txt; SendMessage then
                ' only switches the layout and returns before anything is appended or sent.
                If modelo.ToLower = "s1:record my instructions" Then
                    SendMessage("", modelo, False)
                Else
                    ' FoundProjects is shown as an extra assistant line under the user's prompt;
                    ' only the prompt itself goes to the controller.
                    SendMessage(modelo, soilprofile.FoundProjects, False)
                End If
                ' ShowDialog refuses a form that is already visible, so the Hide just before it is
                ' required.
                Hide()
                ShowDialog()
            Else
                Hide()
            End If
        Else
            Hide()
        End If
    End Sub

    ''' <summary>
    ''' Returns the caller's own list when both unit systems match. Otherwise it converts a copy,
    ''' and the loop starts at index 1, so the first entry of the copy keeps its original units.
    ''' </summary>
    Private Function GetCalibratedSoilsToCurrentUnitSystem(ByRef soils As List(Of EarthPressure.SoilLayer2), ByRef GridUnitSystem As Integer, Optional CurrentProjectUnitSystem As Integer = 2) As List(Of EarthPressure.SoilLayer2)
        If GridUnitSystem = CurrentProjectUnitSystem Then Return soils
        Dim convfactor = UnitConversions.DetermineUnitConvertor(GridUnitSystem, CurrentProjectUnitSystem)
        Dim ResSoils As New List(Of EarthPressure.SoilLayer2)
        EarthPressure.SoilLayer2.CopyArray(soils, ResSoils, True, True)
        For i = 1 To ResSoils.Count - 1
            EarthPressure.ModifyUnits_Soil(ResSoils(i), convfactor, False)
        Next
        Return ResSoils
    End Function
    ''' <summary>
    ''' Returns the same instance when the systems match, otherwise a converted clone.
    ''' AssistandAppendMessage calls it twice per updated layer: first from the project system to
    ''' system 2, then from 2 back. The AI values are therefore written while the layer is in system
    ''' 2; for a project already in system 2 both calls return the layer unchanged.
    ''' </summary>
    Private Function GetCalibratedSoilToCurrentUnitSystem(ByRef soil As EarthPressure.SoilLayer2, ByRef GridUnitSystem As Integer, Optional CurrentProjectUnitSystem As Integer = 2) As EarthPressure.SoilLayer2
        If GridUnitSystem = CurrentProjectUnitSystem Then Return soil
        Dim convfactor = UnitConversions.DetermineUnitConvertor(GridUnitSystem, CurrentProjectUnitSystem)
        Dim ResSoil = soil.Clone(False, False)
        EarthPressure.ModifyUnits_Soil(ResSoil, convfactor, False)
        Return ResSoil
    End Function
    ''' <summary>
    ''' Every control that could send or clear is disabled, and the help button is made visible in
    ''' their place.
    ''' </summary>
    Private Sub lockAICHAT()
        RichInputBox.Enabled = False
        SendFromInputButton.Enabled = False
        SendButton.Enabled = False
        InputBox.Enabled = False
        ClearChatButton.Enabled = False
        BannerLabel.Text = "Versioning Control Disabled"
        HelpButton.Visible = True
    End Sub
    ''' <summary>
    ''' Separate ToolTip objects are used because a ToolTip carries one title for all controls it is
    ''' attached to; MessageTooltip's title set here is reused for every avatar.
    ''' </summary>
    Private Sub createtooltips()
        Dim tooltip1 As New ToolTip
        tooltip1.ToolTipTitle = "Clear Conversation"
        tooltip1.SetToolTip(SendFromInputButton, "Will delete all generated designsections. Only the base model and Control files are kept.")
        tooltip1.SetToolTip(SendButton, "Will delete all generated designsections. Only the base model and Control files are kept.")
        Dim tooltip2 As New ToolTip
        tooltip2.ToolTipTitle = "Delete Message"
        tooltip2.SetToolTip(ClearChatButton, "Clear the current conversation history.")
        MessageTooltip.ToolTipTitle = "MessageInfo"
    End Sub

    ''' <summary>
    ''' Avatar positions come from character positions in ChatHistoryBox, which change when the text
    ''' rewraps, so the text and pictures are rebuilt on every resize.
    ''' </summary>
    Private Sub FRM_AI_CHAT_Resize(sender As Object, e As EventArgs) Handles MyBase.Resize
        DisplayChatHistory()
        showpictures()
    End Sub
    Private Sub FRM_AI_CHAT_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        TopMost = False
        Opacity = 0.97
        FormBorderStyle = FormBorderStyle.Sizable
    End Sub

    ''' <summary>
    ''' Reads the saved conversation only when the global opened flag is True and the file exists.
    ''' The deserialized list replaces conversationHistory outright. The layout switches, and the
    ''' controller's UseReseptionist is set to 2, only when the first message has content.
    ''' </summary>
    Private Sub LoadChatHistory()
        Dim path As String = GetDeepEXDocumentsFolder() + "\" + FileNameZ + "ChatHistory"
        If opened Then
            If File.Exists(path + fileString) Then
                Dim jsonString As String = File.ReadAllText(path + fileString)

                ' Deserialize the JSON back to a list of objects
                If jsonString <> "" Then
                    ' A saved empty list deserializes to an empty list, so after a cleared chat
                    ' this returns Count 0 and the start layout is kept.
                    conversationHistory = JsonSerializer.Deserialize(Of List(Of GPT_Message))(jsonString)

                    ' Display all messages with timestamps
                    If conversationHistory.Count > 0 AndAlso conversationHistory(0).Content IsNot Nothing Then
                        ChangeLayout()
                        controller.UseReseptionist = 2
                        DisplayChatHistory()
                        showpictures()
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Overwrites the history file with the entire list on every call. File.WriteAllText needs the
    ''' ChatHistory folder to exist already, and it is not created here.
    ''' </summary>
    Private Sub SaveChatHistory()
        Dim path As String = GetDeepEXDocumentsFolder() + "\" + FileNameZ + "ChatHistory\"
        Dim jsonString As String = JsonSerializer.Serialize(conversationHistory, New JsonSerializerOptions With {.WriteIndented = False}) ' WriteIndented makes the JSON readable
        File.WriteAllText(path + fileString, jsonString)
    End Sub

    ''' <summary>
    ''' Two paths. The "s1:prompt" command shows a "Continue..." user line and sends a message with
    ''' empty Content, passing the command text as SendMessage_Query's second argument. Any other
    ''' text is echoed, or shown as "Continue..." when long, and then sent. In both paths the reply
    ''' is fetched by polling only when the controller connected; the second path also accepts a
    ''' reply the controller returned straight away. Every caller in this file passes setthreads
    ''' False.
    ''' </summary>
    Private Sub SendMessage(ByVal txt As String, Optional ByVal addparttext As String = "", Optional ByVal setthreads As Boolean = False)
        If setthreads Then
            ' Done before any message is built, so a new thread controller is in place for the
            ' query below.
            controller.CreateThreadController()
        End If
        ' Comparison is case-insensitive because of ToLower, so "S1:PROMPT" also takes this path.
        If txt.ToLower = "s1:prompt" Then
            controller.MessageAbort = False
            ChangeLayout()
            'Exit if the message is is empty.
            If txt = "" Then Exit Sub
            'Create GPTMessage object containing the text I'm sending along with some additional information such as the timestamp
            Dim GPTMessage As New GPT_Message()
            GPTMessage.Role = "User" 'This line is used to desipher if the message is sent by ChatGPT or the user.
            GPTMessage.Content = ""
            GPTMessage.Timestamp = DateTime.Now

            'The append message function calls back to the nodification function with some of the variables.
            AppendMessage("User", "Continue...", DateTime.Now)

            'This sub  displays all the messages that have been send/recieved.
            DisplayChatHistory()
            showpictures()
            checkforvisibilitybuttons()
            Me.Refresh()

            'resetting the UI things so they are ready to take new input and manipulation
            InputBox.Clear()
            ' The outgoing GPTMessage is never added to conversationHistory; only the echo lines
            ' appended above appear in the chat.
            controller.SendMessage_Query(GPTMessage, txt)
            If controller.CouldNotConnect = False Then
                getmessage()
                DisplayChatHistory()
                showpictures()
                Me.Refresh()
            End If
        Else
            ' Clearing the abort flag before sending lets getmessage poll afresh even if the
            ' previous request was stopped.
            controller.MessageAbort = False
            ChangeLayout()
            'Exit if the message is is empty.
            If txt = "" Then Exit Sub
            'Create GPTMessage object containing the text I'm sending along with some additional information such as the timestamp
            Dim GPTMessage As New GPT_Message()
            GPTMessage.Role = "User" 'This line is used to desipher if the message is sent by ChatGPT or the user.
            GPTMessage.Content = txt
            GPTMessage.Timestamp = DateTime.Now

            'The append message function calls back to the nodification function with some of the variables.
            If txt.Length > 2255 Then
                AppendMessage("Assistent", "Continue...", DateTime.Now)
            Else
                AppendMessage("User", txt, DateTime.Now)
            End If


            ' addparttext is shown under the "Assistent" role, so DisplayPictures gives it the
            ' right-hand avatar.
            If Not addparttext = "" Then
                AppendMessage("Assistent", addparttext, DateTime.Now)
            End If
            'This sub  displays all the messages that have been send/recieved.
            DisplayChatHistory()
            showpictures()
            checkforvisibilitybuttons()
            Me.Refresh()
            'resetting the UI things so they are ready to take new input and manipulation
            InputBox.Clear()
            controller.SendMessage_Query(GPTMessage, "")
            ' With no immediate reply from the controller, the form blocks in getmessage; if
            ' messagereturned is already filled, it is processed directly and cleared so the next
            ' send does not process it again.
            If controller.CouldNotConnect = False And controller.messagereturned = "" Then
                getmessage()
                DisplayChatHistory()
                showpictures()
                Me.Refresh()
            ElseIf Not controller.messagereturned = "" Then
                AssistandAppendMessage("Assistent", controller.messagereturned, DateTime.Now)
                controller.messagereturned = ""
            End If
        End If
    End Sub

    ''' <summary>
    ''' Sends txt as a system-role message after recording a visible confirmation line. That line is
    ''' appended before the empty check, so it appears even when txt is empty and nothing is sent.
    ''' </summary>
    Private Sub GetConfirm(ByVal txt As String)
        AppendMessage("User", "Confirmed - one second...", DateTime.Now)
        controller.MessageAbort = False
        'Exit if the message is is empty.
        If txt = "" Then Exit Sub
        'Create GPTMessage object containing the text I'm sending along with some additional information such as the timestamp
        Dim GPTMessage As New GPT_Message()
        GPTMessage.Role = "system" 'This line is used to desipher if the message is sent by ChatGPT or the user.
        GPTMessage.Content = txt
        GPTMessage.Timestamp = DateTime.Now
        DisplayChatHistory()
        showpictures()
        checkforvisibilitybuttons()
        Me.Refresh()
        'resetting the UI things so they are ready to take new input and manipulation
        InputBox.Clear()
        controller.SendMessage_Query(GPTMessage, "")
        If controller.CouldNotConnect = False Then
            getmessage()
            DisplayChatHistory()
            showpictures()
            Me.Refresh()
        End If
    End Sub

    ''' <summary>
    ''' Same send-and-poll sequence as SendMessage, but the echoed line is AssistantTitle rather
    ''' than txt, and the lowercase "user" role places its avatar on the left like any role other
    ''' than "Assistent".
    ''' </summary>
    Private Sub SendMessageWallSelect(ByVal txt As String)
        controller.MessageAbort = False
        ChangeLayout()
        'Exit if the message is is empty.
        If txt = "" Then Exit Sub
        'Create GPTMessage object containing the text I'm sending along with some additional information such as the timestamp
        Dim GPTMessage As New GPT_Message()
        GPTMessage.Role = "user" 'This line is used to desipher if the message is sent by ChatGPT or the user.
        GPTMessage.Content = txt
        GPTMessage.Timestamp = DateTime.Now

        'The append message function calls back to the nodification function with some of the variables.
        AppendMessage("user", AssistantTitle, DateTime.Now)

        'This sub  displays all the messages that have been send/recieved.
        DisplayChatHistory()
        showpictures()
        checkforvisibilitybuttons()
        Me.Refresh()

        'resetting the UI things so they are ready to take new input and manipulation
        InputBox.Clear()
        controller.SendMessage_Query(GPTMessage, "")
        If controller.CouldNotConnect = False Then
            getmessage()
            DisplayChatHistory()
            showpictures()
            Me.Refresh()
        End If
    End Sub

#Region "Soil Adjustment"
    ''' <summary>
    ''' Builds the layer list for the design section at SelectedLoadCase by looking up, for each
    ''' layer of that section's boring in order, the Sleeves entry at the layer's SoilTypeIndex. Two
    ''' layers sharing a SoilTypeIndex yield the same sleeve twice.
    ''' </summary>
    Private Function getSoils(ByRef proj As ProjectModel) As List(Of EarthPressure.SoilLayer2)
        Dim bd As SummaryTableBuilder.DesignSection = proj.DesignSections(SelectedLoadCase)
        Dim bi As BoringHelpers.Boring = proj.Borings(bd.BoringIndex)
        Dim SoilProfileNAMEs As New List(Of EarthPressure.SoilLayer2)
        For i = 0 To bi.Layers.Count - 1
            SoilProfileNAMEs.Add(proj.Sleeves(bi.Layers(i).SoilTypeIndex))
        Next
        Return SoilProfileNAMEs
    End Function


    ''' <summary>
    ''' Writes Soils(i) back into the Sleeves slot of boring layer i, keeping the slot's existing
    ''' TAG. Soils needs at least as many entries as the boring has layers, and when layers share a
    ''' SoilTypeIndex the later layer's entry is the one kept.
    ''' </summary>
    Private Sub SetSoils(ByRef proj As ProjectModel, ByRef Soils As List(Of EarthPressure.SoilLayer2))
        Dim bd As SummaryTableBuilder.DesignSection = proj.DesignSections(SelectedLoadCase)
        Dim bi As BoringHelpers.Boring = proj.Borings(bd.BoringIndex)
        For i = 0 To bi.Layers.Count - 1
            Dim Gridtag = proj.Sleeves(bi.Layers(i).SoilTypeIndex).TAG
            proj.Sleeves(bi.Layers(i).SoilTypeIndex) = Soils(i)
            proj.Sleeves(bi.Layers(i).SoilTypeIndex).TAG = Gridtag
        Next
    End Sub

#End Region

#Region "Assistent to Chat"

    ''' <summary>
    ''' Handles one reply. It first tries to take a "Reason" field from a JSON object, then tries to
    ''' read a fenced JSON array of soil entries. Soil entries are matched to the current layers,
    ''' written into clones, and summarized in the chat; the user must then confirm the change in
    ''' FRM_SoilComparison. Without soil entries, or if processing fails, the reply text is stored
    ''' as a normal message.
    ''' </summary>
    Private Sub AssistandAppendMessage(ByVal role As String, ByVal message As String, ByVal timestamp As DateTime)
        goteninfo = True
        Dim issue As Boolean = False
        Dim newmessage As String = ""
        Dim MsgSend As New List(Of String)


        Try
            ' Trim whitespace and remove starting and ending tags
            Dim resultString As String = message.Trim()
            ' Strips a leading json code fence and a trailing fence so JObject.Parse sees bare
            ' JSON; text without fences is parsed as it stands.
            If resultString.StartsWith("```json") Then
                resultString = resultString.Substring(7)  ' Remove the beginning "```json"
            End If

            If resultString.EndsWith("```") Then
                resultString = resultString.Substring(0, resultString.Length - 3)  ' Remove the ending "```"
            End If


            Try
                ' A reply that is not a JSON object, or lacks a Reason key, throws into the empty
                ' catches and leaves newmessage unchanged.
                Dim jsonObject As JObject = JObject.Parse(resultString)
                Try
                    newmessage = jsonObject("Reason").ToString()
                Catch ex As Exception

                End Try

            Catch ex As Exception

            End Try


            Try
                ' ReadSoils is given the original message, not the stripped one, because its
                ' pattern needs the opening fence to be present.
                Dim SoilsApply As List(Of SoilParametersGeneration.Soil_GPT_Out) = ReadSoils(message)
                Dim SoilTotal As New List(Of EarthPressure.SoilLayer2)
                ' The project's current layers; SoilTotal below holds clones of them, so the
                ' proposed values are written to the clones while this list is what SetSoils
                ' receives.
                Dim SoilprojChangesList As List(Of EarthPressure.SoilLayer2) = getSoils(CountryLookup.Project3D)

                Dim GridSoils As New List(Of String)
                Try
                    ' ProjectUsed values above 3 are treated as indexes into
                    ' FRM_SoilProfilesCheck.SoilProfilesReturn and replaced by a name, country and
                    ' city string. One non-numeric value makes CDbl throw, and because the Try
                    ' wraps the whole loop, the remaining entries are left unconverted.
                    For Each x In SoilsApply
                        If CDbl(x.ProjectUsed) > 3 Then
                            x.ProjectUsed = FRM_SoilProfilesCheck.SoilProfilesReturn(CInt(x.ProjectUsed)).Name + ";?Number?;" + FRM_SoilProfilesCheck.SoilProfilesReturn(CInt(x.ProjectUsed)).Country + ";?Country?;" + FRM_SoilProfilesCheck.SoilProfilesReturn(CInt(x.ProjectUsed)).City + ";?Project_Location?"
                        End If
                    Next
                Catch ex As Exception

                End Try
                For Each x In SoilprojChangesList
                    SoilTotal.Add(x.Clone(False, False))
                Next

                ' Case where the layer list has one more entry than the reply: entry i maps to
                ' layer i + 1 and layer 0 is left alone. Example: 4 layers and 3 entries map
                ' entries 0, 1, 2 to layers 1, 2, 3.
                If SoilTotal.Count = SoilsApply.Count + 1 And SoilsApply.Count > 0 Then
                    For i = 0 To SoilTotal.Count - 2
                        Dim Notes As String = ""
                        Dim GridNotes As String = ""

                        Try
                            If Not SoilsApply(i).Note Is Nothing Then
                                Notes = Convert.ToString(SoilsApply(i).Note)
                            End If
                        Catch ex As Exception

                        End Try


                        ' A layer is overwritten only when the entry reports a soil match and its
                        ' note does not already contain BEST FIT.
                        If SoilsApply(i).FoundSoilMatch = True And Notes.ToUpper.Contains("BEST FIT") = False Then
                            SoilTotal(i + 1) = GetCalibratedSoilToCurrentUnitSystem(SoilTotal(i + 1), CountryLookup.Project3D.GeneralInfo.UnitSystem)

                            Dim FitRatio As Double
                            ' FittedSoilRatio is parsed with the current culture, unlike the six
                            ' fields below, and the strengths are rescaled only when it parses.
                            If Double.TryParse(SoilsApply(i).FittedSoilRatio, FitRatio) Then
                                AdjustSoilStrengthsForFittnessLogic(SoilsApply(i).SoilTrain_out, FitRatio)
                            End If

                            ' Parsed with the invariant culture so a decimal point is read the
                            ' same on any system. A field that fails to parse yields 0, which VB
                            ' copies back into the property passed ByRef.
                            Double.TryParse(SoilsApply(i).SoilTrain_out.E_soil, NumberStyles.Float, CultureInfo.InvariantCulture, SoilTotal(i + 1).ElasticModulus)
                            Double.TryParse(SoilsApply(i).SoilTrain_out.SU, NumberStyles.Float, CultureInfo.InvariantCulture, SoilTotal(i + 1).UndrainedShearStrength)
                            Double.TryParse(SoilsApply(i).SoilTrain_out.Phi, NumberStyles.Float, CultureInfo.InvariantCulture, SoilTotal(i + 1).FrictionAngle)
                            Double.TryParse(SoilsApply(i).SoilTrain_out.Cohesion, NumberStyles.Float, CultureInfo.InvariantCulture, SoilTotal(i + 1).Cohesion)
                            Double.TryParse(SoilsApply(i).SoilTrain_out.Ko, NumberStyles.Float, CultureInfo.InvariantCulture, SoilTotal(i + 1).KoNormallyConsolidated)
                            Double.TryParse(SoilsApply(i).SoilTrain_out.GammaTot, NumberStyles.Float, CultureInfo.InvariantCulture, SoilTotal(i + 1).UnitWeightTotal)

                            ' Becomes the prefix of this layer's summary line and is joined
                            ' without a space, giving for example "BEST FITSoil Type: ...".
                            Notes = "BEST FIT"
                            If SoilsApply(i).ProjectUsed <> "" And SoilsApply(i).ProjectUsed <> "" Then
                                GridNotes = "From geographical location: " + SoilsApply(i).ProjectUsed + ". "
                            End If
                            ' Converts the layer, now holding values in unit system 2, back into
                            ' the project's unit system.
                            SoilTotal(i + 1) = GetCalibratedSoilToCurrentUnitSystem(SoilTotal(i + 1), 2, CountryLookup.Project3D.GeneralInfo.UnitSystem)
                        End If
                        If Notes = "" Then
                            GridSoils.Add("Soil Type: " + SoilTotal(i + 1).GetSoilTypeDescription(SoilTotal(i + 1).SoilType) + " Description: " + SoilTotal(i + 1).Description + " Notes: " + GridNotes)
                        Else
                            GridSoils.Add(Notes + "Soil Type: " + SoilTotal(i + 1).GetSoilTypeDescription(SoilTotal(i + 1).SoilType) + " Description: " + SoilTotal(i + 1).Description + " Notes: " + GridNotes)
                        End If

                    Next
                ElseIf SoilsApply.Count = SoilTotal.Count Then
                    ' Same reply size as the layer list: entry i maps directly to layer i,
                    ' including layer 0.
                    For i = 0 To SoilTotal.Count - 1
                        Dim Notes As String = ""
                        Dim GridNotes As String = ""

                        Try
                            If Not SoilsApply(i).Note Is Nothing Then
                                Notes = Convert.ToString(SoilsApply(i).Note)
                            End If
                        Catch ex As Exception

                        End Try


                        If SoilsApply(i).FoundSoilMatch = True And Notes.ToUpper.Contains("BEST FIT") = False Then
                            SoilTotal(i) = GetCalibratedSoilToCurrentUnitSystem(SoilTotal(i), CountryLookup.Project3D.GeneralInfo.UnitSystem)

                            Dim FitRatio As Double
                            If Double.TryParse(SoilsApply(i).FittedSoilRatio, FitRatio) Then
                                AdjustSoilStrengthsForFittnessLogic(SoilsApply(i).SoilTrain_out, FitRatio)
                            End If

                            Double.TryParse(SoilsApply(i).SoilTrain_out.E_soil, NumberStyles.Float, CultureInfo.InvariantCulture, SoilTotal(i).ElasticModulus)
                            Double.TryParse(SoilsApply(i).SoilTrain_out.SU, NumberStyles.Float, CultureInfo.InvariantCulture, SoilTotal(i).UndrainedShearStrength)
                            Double.TryParse(SoilsApply(i).SoilTrain_out.Phi, NumberStyles.Float, CultureInfo.InvariantCulture, SoilTotal(i).FrictionAngle)
                            Double.TryParse(SoilsApply(i).SoilTrain_out.Cohesion, NumberStyles.Float, CultureInfo.InvariantCulture, SoilTotal(i).Cohesion)
                            Double.TryParse(SoilsApply(i).SoilTrain_out.Ko, NumberStyles.Float, CultureInfo.InvariantCulture, SoilTotal(i).KoNormallyConsolidated)
                            Double.TryParse(SoilsApply(i).SoilTrain_out.GammaTot, NumberStyles.Float, CultureInfo.InvariantCulture, SoilTotal(i).UnitWeightTotal)

                            If SoilsApply(i).ProjectUsed <> "" And SoilsApply(i).ProjectUsed <> "" Then
                                GridNotes = "From geographical location: " + SoilsApply(i).ProjectUsed + ". "
                            End If
                            Notes = "BEST FIT"
                            SoilTotal(i) = GetCalibratedSoilToCurrentUnitSystem(SoilTotal(i), 2, CountryLookup.Project3D.GeneralInfo.UnitSystem)
                        End If
                        If Notes = "" Then
                            GridSoils.Add("Soil Type: " + SoilTotal(i).GetSoilTypeDescription(SoilTotal(i).SoilType) + " Description: " + SoilTotal(i).Description + " Notes: " + GridNotes)
                        Else
                            GridSoils.Add(Notes + "Soil Type: " + SoilTotal(i).GetSoilTypeDescription(SoilTotal(i).SoilType) + " Description: " + SoilTotal(i).Description + " Notes: " + GridNotes)
                        End If

                    Next
                ElseIf SoilTotal.Count > SoilsApply.Count And SoilsApply.Count > 0 Then
                    ' Fewer entries than layers: each layer is compared with every entry, and an
                    ' entry applies to a layer only when soil type description, description and
                    ' name all match case-insensitively. A layer matching several entries is
                    ' updated by each in turn, and the last one wins.
                    For e = 0 To SoilTotal.Count - 1
                        For n = 0 To SoilsApply.Count - 1
                            Try
                                Dim SoilTypeCHANGEPROMPT = SoilsApply(n).Type
                                Dim SoilDescriptionCHANGEPROMPT = SoilsApply(n).Description
                                Dim SoilNameCHANGEPROMPT = SoilsApply(n).Name

                                Dim SoilTypeGrid = SoilTotal(e).GetSoilTypeDescription(SoilTotal(e).SoilType)
                                Dim SoilDescriptionGrid = SoilTotal(e).Description
                                Dim SoilNameGrid = SoilTotal(e).Name


                                ' Comparison results are compared with True, so the condition
                                ' holds only when all three pairs match; any exception here skips
                                ' just this pair.
                                If SoilTypeCHANGEPROMPT.ToLower = SoilTypeGrid.ToLower = True And SoilDescriptionCHANGEPROMPT.ToLower = SoilDescriptionGrid.ToLower = True And SoilNameGrid.ToLower = SoilNameCHANGEPROMPT.ToLower = True Then
                                    Dim Notes As String = ""
                                    Dim GridNotes As String = ""
                                    Try
                                        If Not SoilsApply(n).Note Is Nothing Then
                                            Notes = Convert.ToString(SoilsApply(n).Note)
                                        End If
                                    Catch ex As Exception
                                    End Try

                                    If SoilsApply(n).FoundSoilMatch = True And Notes.ToUpper.Contains("BEST FIT") = False Then
                                        SoilTotal(e) = GetCalibratedSoilToCurrentUnitSystem(SoilTotal(e), CountryLookup.Project3D.GeneralInfo.UnitSystem)

                                        Dim FitRatio As Double
                                        If Double.TryParse(SoilsApply(n).FittedSoilRatio, FitRatio) Then
                                            AdjustSoilStrengthsForFittnessLogic(SoilsApply(n).SoilTrain_out, FitRatio)
                                        End If

                                        Double.TryParse(SoilsApply(n).SoilTrain_out.E_soil, NumberStyles.Float, CultureInfo.InvariantCulture, SoilTotal(e).ElasticModulus)
                                        Double.TryParse(SoilsApply(n).SoilTrain_out.SU, NumberStyles.Float, CultureInfo.InvariantCulture, SoilTotal(e).UndrainedShearStrength)
                                        Double.TryParse(SoilsApply(n).SoilTrain_out.Phi, NumberStyles.Float, CultureInfo.InvariantCulture, SoilTotal(e).FrictionAngle)
                                        Double.TryParse(SoilsApply(n).SoilTrain_out.Cohesion, NumberStyles.Float, CultureInfo.InvariantCulture, SoilTotal(e).Cohesion)
                                        Double.TryParse(SoilsApply(n).SoilTrain_out.Ko, NumberStyles.Float, CultureInfo.InvariantCulture, SoilTotal(e).KoNormallyConsolidated)
                                        Double.TryParse(SoilsApply(n).SoilTrain_out.GammaTot, NumberStyles.Float, CultureInfo.InvariantCulture, SoilTotal(e).UnitWeightTotal)

                                        Notes = "BEST FIT"
                                        If SoilsApply(n).ProjectUsed <> "" And SoilsApply(n).ProjectUsed <> "" Then
                                            GridNotes = "From geographical location: " + SoilsApply(n).ProjectUsed + ". "
                                        End If
                                        SoilTotal(e) = GetCalibratedSoilToCurrentUnitSystem(SoilTotal(e), 2, CountryLookup.Project3D.GeneralInfo.UnitSystem)

                                    End If
                                    If Notes = "" Then
                                        ' In this case the summary line uses the entry's type and
                                        ' description rather than the layer's.
                                        GridSoils.Add("Soil Type: " + SoilTypeCHANGEPROMPT + " Description: " + SoilDescriptionCHANGEPROMPT + " Notes: " + GridNotes)
                                    Else
                                        GridSoils.Add(Notes + "Soil Type: " + SoilTypeCHANGEPROMPT + " Description: " + SoilDescriptionCHANGEPROMPT + " Notes: " + GridNotes)
                                    End If


                                End If
                            Catch ex As Exception
                            End Try
                        Next
                    Next
                    ' Reorders or filters the entries to line up with the layers before they are
                    ' passed to the comparison dialog; the returned flag is not checked here.
                    recalculateAIinput(SoilsApply, SoilTotal)
                Else
                    ' This text is kept only if nothing below replaces newmessage.
                    newmessage = "The command was not followed."
                End If
                ' Any parsed soil entry means the reply is stored as a summary of the changes
                ' instead of its own text; issue then stops the generic append at the end.
                If SoilsApply.Count > 0 Then
                    newmessage = "The Soils were updated as follows:"
                    For Each s In GridSoils
                        newmessage = newmessage + vbNewLine + s
                    Next
                    issue = True

                    Dim GPTMessage As New GPT_Message()
                    GPTMessage.Role = role 'This line is used to desipher if the message is sent by ChatGPT or the user.
                    GPTMessage.Content = newmessage
                    GPTMessage.Timestamp = timestamp

                    ' vbNullString compares equal to an empty string in VB, so an empty role or
                    ' reply is neither stored nor displayed.
                    If Not role = vbNullString And Not message = vbNullString Then
                        conversationHistory.Add(GPTMessage)
                        SaveChatHistory()
                        DisplayChatHistory()
                        showpictures()
                    End If

                    ' Starts at 1, so layer 0 is excluded; for every other layer, dry unit weight
                    ' is capped at total unit weight.
                    For i = 1 To SoilTotal.Count - 1
                        SoilTotal(i).UnitWeightDry = Math.Min(SoilTotal(i).UnitWeightDry, SoilTotal(i).UnitWeightTotal)
                    Next

                    ' Applied before the comparison dialog, so the user reviews values already
                    ' limited by ToleranceSoilMaxRatio.
                    If SoilAdjustmentTolerance Then EarthPressure.SoilLayer2.LimitSuforOriginalValues(SoilprojChangesList, SoilTotal, ToleranceSoilMaxRatio)
                    Dim SoilsCHECK As New FRM_SoilComparison(SoilprojChangesList, SoilTotal, SoilsApply)
                    ' The project is changed only when the comparison dialog is accepted, and it
                    ' receives SoilprojChangesList rather than SoilTotal; the chat form then
                    ' hides.
                    If SoilsCHECK.GetVals Then
                        SetSoils(CountryLookup.Project3D, SoilprojChangesList)
                        Hide()
                    End If

                Else
                    ' Replies without a soil array are stored with their full text.
                    newmessage = message
                End If
            Catch ex As Exception

            End Try
        Catch ex As Exception
            ' Reached when the reply itself cannot be processed, such as a Nothing message failing
            ' on Trim; the raw value is then what gets stored.
            newmessage = message
        End Try

        ' Generic path for replies that were not turned into a soil summary.
        If Not issue Then
            Dim GPTMessage As New GPT_Message()
            GPTMessage.Role = role 'This line is used to desipher if the message is sent by ChatGPT or the user.
            GPTMessage.Content = newmessage
            GPTMessage.Timestamp = timestamp

            If Not role = vbNullString And Not message = vbNullString Then
                conversationHistory.Add(GPTMessage)
                SaveChatHistory()
                DisplayChatHistory()
                showpictures()
            End If

            ' Rewrites the command lines in MsgSend in place; the loop below then clears the chat
            ' box and redraws the avatars once per entry.
            ClearCreateNewDesignSectionLEM(MsgSend)

            For Each CONV In MsgSend
                ChatHistoryBox.Clear()
                showpictures()
            Next
        End If

    End Sub

    ''' <summary>
    ''' Runs only when the layers outnumber the entries by more than one. For each layer in order,
    ''' it collects the first entry whose type, description and name match. When the collected count
    ''' equals the number of layers minus one, it replaces the caller's list through ByRef and
    ''' returns True; otherwise the list is unchanged. Example: 5 layers and matches for 3 of them
    ''' give 3 ≠ 4, so it returns False.
    ''' </summary>
    Private Function recalculateAIinput(ByRef list As List(Of SoilParametersGeneration.Soil_GPT_Out), ByRef soils As List(Of EarthPressure.SoilLayer2)) As Boolean
        Dim tempList As New List(Of SoilParametersGeneration.Soil_GPT_Out)

        If soils.Count - 1 > list.Count Then
            For u = 0 To soils.Count - 1
                For n = 0 To list.Count - 1
                    Dim SoilTypeCHANGEPROMPT = list(n).Type
                    Dim SoilDescriptionCHANGEPROMPT = list(n).Description
                    Dim SoilNameCHANGEPROMPT = list(n).Name

                    Dim SoilTypeGrid = soils(u).GetSoilTypeDescription(soils(u).SoilType)
                    Dim SoilDescriptionGrid = soils(u).Description
                    Dim SoilNameGrid = soils(u).Name


                    If SoilTypeCHANGEPROMPT.ToLower = SoilTypeGrid.ToLower = True And SoilDescriptionCHANGEPROMPT.ToLower = SoilDescriptionGrid.ToLower = True And SoilNameGrid.ToLower = SoilNameCHANGEPROMPT.ToLower = True Then
                        ' One entry can be collected for several layers, so the replacement list
                        ' may contain repeats.
                        tempList.Add(list(n))
                        Exit For
                    End If
                Next
            Next
        End If

        If tempList.Count = soils.Count - 1 Then
            list = tempList
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Fitness values from 0.97 to 1541, and values at or below 0, leave the parameters untouched;
    ''' the zero test also keeps 1 / fitness from dividing by zero. Other values scale the strengths
    ''' by 1 / fitness. Below 155 that factor is further multiplied by 1 − 85·(155 − fitness)/155.
    ''' Example: fitness 2000 gives scale 1/2000 = 0.0005 with no extra factor.
    ''' </summary>
    Sub AdjustSoilStrengthsForFittnessLogic(ByRef s As SoilParametersGeneration.SoilVariables, ByRef fitness As Double)
        If Not (fitness >= 0.97 And fitness <= 1541) AndAlso Not fitness <= 0 Then
            Dim scale = 1 / fitness
            If fitness < 155 Then
                scale *= 1 - 85 * (155 - fitness) / 155
            End If
            s.AdjustStrengthParameters(scale)
        End If
    End Sub
    ''' <summary>
    ''' Only the first fenced json block is read. Without the Singleline option, the dot does not
    ''' match newlines, so the array must sit on the same line as its fences. A block that fails to
    ''' parse, or an array that cannot be converted to Soil_GPT_Out, yields an empty list.
    ''' </summary>
    Function ReadSoils(ByVal input As String) As List(Of SoilParametersGeneration.Soil_GPT_Out)
        ' Regular expression to match everything between ```json and ```
        Dim pattern As String = "(?<=```json).*?(?=```)"

        ' Find the match
        Dim match As Match = Regex.Match(input, pattern)

        Dim SoilData As New List(Of SoilParametersGeneration.Soil_GPT_Out)

        Try
            If match.Success Then
                ' Get the extracted text
                Dim extractedText As String = match.Value


                ' Optional: Deserialize the extracted JSON text
                Try
                    Dim jsonArray As JArray = JArray.Parse(extractedText)
                    ' SoilData is set before the logging loop, so a missing key there throws into
                    ' the catch but the parsed list is still returned.
                    SoilData = jsonArray.ToObject(Of List(Of SoilParametersGeneration.Soil_GPT_Out))
                    ' Accessing specific data
                    For Each jsonObject As JObject In jsonArray
                        Console.WriteLine("Soil Layer Name: " & jsonObject("Soil_Layer_Name").ToString() & ", Soil Type: " & jsonObject("Soil_Type").ToString())
                    Next

                Catch ex As Exception
                    Console.WriteLine("No JSON found in the output. " & ex.Message)

                End Try
            Else
                Console.WriteLine("No match found.")
            End If
        Catch ex As Exception
        End Try
        Return SoilData

    End Function
#End Region

#Region "Add Message to List with Functions"
    ''' <summary>
    ''' The ?AINEWLINE? marker in a message becomes a CRLF line break. Each stored message rewrites
    ''' the history file and redraws everything, so appending n messages costs n full saves and
    ''' renders.
    ''' </summary>
    Private Sub AppendMessage(ByVal role As String, ByVal message As String, ByVal timestamp As DateTime)
        Dim GPTMessage As New GPT_Message()
        GPTMessage.Role = role 'This line is used to desipher if the message is sent by ChatGPT or the user.
        GPTMessage.Content = message.Replace("?AINEWLINE?", ChrW(13) & ChrW(10))
        GPTMessage.Timestamp = timestamp

        If Not role = vbNullString And Not message = vbNullString Then
            conversationHistory.Add(GPTMessage)
            SaveChatHistory()
            DisplayChatHistory()
            showpictures()
        End If

    End Sub
    ''' <summary>
    ''' Rebuilds ChatHistoryBox from the whole history, then moves the caret, the view and the
    ''' scrollbar value to the end so the newest message is visible. SelectCHat at the end also
    ''' empties the input box.
    ''' </summary>
    Private Sub DisplayChatHistory()
        ChatHistoryBox.Clear()
        VerticalModeMessage.Clear()

        ' Display all messages with timestamps
        For Each message As GPT_Message In conversationHistory
            DisplayMessage(message)
        Next

        showpictures()
        ChatHistoryBox.SelectionStart = ChatHistoryBox.Text.Length
        ChatHistoryBox.ScrollToCaret()
        SelectCHat()
        setscrollbar()
        ' setscrollbar has just recomputed Maximum from the new text length, so this pins the bar
        ' to the bottom.
        ChatScrollBar.Value = ChatScrollBar.Maximum

        Me.Refresh()
    End Sub

    ''' <summary>
    ''' Resetting VerticalmodePointer to 0 makes DisplayPictures search the box text from the start,
    ''' so the pictures are matched to messages in history order.
    ''' </summary>
    Private Sub showpictures()
        LeftMarginPanel.Controls.Clear()
        RightMarginPanel.Controls.Clear()
        VerticalmodePointer = 0
        ' Display all messages with timestamps
        For Each message As GPT_Message In conversationHistory
            DisplayPictures(message)
        Next
    End Sub

    ''' <summary>
    ''' Places one avatar per displayed message at the vertical position of that message's text. It
    ''' takes the first occurrence of the content at or after VerticalmodePointer, so repeated
    ''' identical messages map to successive occurrences. Example: with "Continue..." at offsets 10
    ''' and 80, the first message uses 10 and the pointer moves to 11, so the second uses 80. If no
    ''' occurrence is found the offset stays 0.
    ''' </summary>
    Private Sub DisplayPictures(message As GPT_Message)
        If Not message.Content = "" And Not message.Role = "system" Then
            Dim index = GetIndexes(ChatHistoryBox.Text, message.Content)
            Dim indexlocate As Integer = 0
            For i = 0 To index.Count - 1
                If index(i) >= VerticalmodePointer Then
                    indexlocate = index(i)
                    Exit For
                End If
            Next
            VerticalmodePointer = indexlocate + 1
            Dim pictureLocation As Point = ChatHistoryBox.GetPositionFromCharIndex(indexlocate)
            ' Only the exact role "Assistent" gets the right-hand avatar; "User", "user" and any
            ' other role that is not "system" get the left one.
            If message.Role = "Assistent" Then
                ' GetPositionFromCharIndex reports a negative Y for text scrolled above the
                ' visible area, and no picture is made for such messages.
                If pictureLocation.Y >= 0 Then
                    Dim VerticalImage As New PictureBox
                    VerticalImage.BackgroundImage = RightAvatar.BackgroundImage
                    VerticalImage.Size = RightAvatar.Size
                    VerticalImage.Anchor = RightAvatar.Anchor
                    VerticalImage.BackgroundImageLayout = RightAvatar.BackgroundImageLayout
                    VerticalImage.Margin = RightAvatar.Margin
                    VerticalImage.Location = New Point(RightAvatar.Location.X, pictureLocation.Y)
                    VerticalImage.Visible = True
                    VerticalModeMessage.Add(VerticalImage)
                    MessageTooltip.SetToolTip(VerticalModeMessage(VerticalModeMessage.Count - 1), message.Timestamp.ToString)
                    RightMarginPanel.Controls.Add(VerticalModeMessage(VerticalModeMessage.Count - 1))
                End If
            Else
                If pictureLocation.Y >= 0 Then
                    Dim VerticalImage As New PictureBox
                    VerticalImage.BackgroundImage = LeftAvatar.BackgroundImage
                    VerticalImage.Size = LeftAvatar.Size
                    VerticalImage.Anchor = LeftAvatar.Anchor
                    VerticalImage.BackgroundImageLayout = LeftAvatar.BackgroundImageLayout
                    VerticalImage.Margin = LeftAvatar.Margin
                    VerticalImage.Visible = True
                    VerticalImage.Location = New Point(LeftAvatar.Location.X, pictureLocation.Y)
                    VerticalModeMessage.Add(VerticalImage)
                    MessageTooltip.SetToolTip(VerticalModeMessage(VerticalModeMessage.Count - 1), message.Timestamp.ToString)
                    LeftMarginPanel.Controls.Add(VerticalModeMessage(VerticalModeMessage.Count - 1))
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Lists every start offset of val in str. Each search restarts one character after the last
    ''' hit, so overlapping occurrences count: "aa" in "aaaa" gives 0, 1 and 2. val must not be
    ''' empty; DisplayPictures skips empty content before calling.
    ''' </summary>
    Private Function GetIndexes(str As String, val As String) As List(Of Integer)
        Dim list As List(Of Integer) = New List(Of Integer)


        Dim index As Integer = str.IndexOf(val)
        While index <> -1
            list.Add(index)
            index = str.IndexOf(val, index + 1)
        End While

        Return list
    End Function
    ''' <summary>
    ''' Scanning cursor shared by showpictures, which resets it, and DisplayPictures, which moves it
    ''' past each placed message.
    ''' </summary>
    Dim VerticalmodePointer As Integer
    ''' <summary>
    ''' Appends the message plus a line break and selects the newly added span in order to set its
    ''' alignment. When the box held at most one character before the append, the whole text is
    ''' selected instead. Because system messages are filtered out at the top, every message that
    ''' reaches the alignment step is right-aligned.
    ''' </summary>
    Private Sub DisplayMessage(message As GPT_Message)
        If Not message.Content = "" And Not message.Role = "system" Then
            Dim ScanLine As String = message.Content + ChrW(13) + ChrW(10)
            Dim cursorposition As Integer = ChatHistoryBox.Text.Count - 1
            ChatHistoryBox.AppendText(ScanLine)
            Dim cursorpositionnew As Integer = ChatHistoryBox.Text.Count - 1
            If cursorposition > 0 Then
                ChatHistoryBox.Select(cursorposition, cursorpositionnew - cursorposition)
            Else
                ChatHistoryBox.SelectAll()
            End If

            If message.Role = "system" Then
                ChatHistoryBox.SelectionAlignment = HorizontalAlignment.Left
            Else
                ChatHistoryBox.SelectionAlignment = HorizontalAlignment.Right
            End If
        End If
        SelectCHat()
    End Sub
#End Region

#Region "End Appension Funtions"
    ''' <summary>
    ''' Enter without Shift sends the trimmed text and suppresses the key so no line break is
    ''' inserted; Shift+Enter still adds a new line.
    ''' </summary>
    Private Sub TxtInput_KeyDown(sender As Object, e As KeyEventArgs) Handles InputBox.KeyDown
        If e.KeyCode = Keys.Enter AndAlso Not e.Shift Then
            SendMessage(InputBox.Text.Trim, , False)
            e.SuppressKeyPress = True
        End If
        If InputBox.Text = "Enter your GPT Prompt..." Then
            InputBox.ForeColor = Color.DimGray
        Else
            InputBox.ForeColor = Color.Black
        End If
    End Sub

    Private Sub TxtInput_Keyup(sender As Object, e As KeyEventArgs) Handles InputBox.KeyUp
        checkforvisibilitybuttons()
    End Sub
    ''' <summary>
    ''' Scrolling moves the text relative to the margin panels, so the avatars are placed again from
    ''' the new character positions.
    ''' </summary>
    Private Sub txtChat_Scroll(sender As Object, e As EventArgs) Handles ChatHistoryBox.VScroll
        showpictures()
    End Sub
    Private Sub txtInput_Click(sender As Object, e As EventArgs) Handles InputBox.Click
        If InputBox.Text = "Enter your GPT Prompt..." Then
            InputBox.Text = ""
        End If
    End Sub

    ''' <summary>
    ''' The send button shows only while the input is empty or holds "Continue...", and the clear
    ''' button hides as soon as the history has any message.
    ''' </summary>
    Private Sub checkforvisibilitybuttons()
        If InputBox.Text = "Continue..." Or InputBox.Text = "" Then
            SendButton.Visible = True
        Else
            SendButton.Visible = False
        End If
        If conversationHistory.Count > 0 Then
            ClearChatButton.Visible = False
        Else
            ClearChatButton.Visible = True
        End If
    End Sub
    Private Sub btnSend_Click_1(sender As Object, e As EventArgs) Handles SendButton.Click
        SendMessage(InputBox.Text.Trim, , False)
        SendButton.Visible = False
    End Sub

    ''' <summary>
    ''' Clears both the local history and the controller's messages, then saves, so the file is
    ''' overwritten with an empty JSON list.
    ''' </summary>
    Private Sub btnChatClear_Click_1(sender As Object, e As EventArgs) Handles ClearChatButton.Click
        ' Clear the conversation history
        conversationHistory.Clear()
        controller.CLEARMessages()
        DisplayChatHistory()
        showpictures()
        SaveChatHistory()
        ClearChatButton.Visible = False
        ChatScrollBar.Visible = False

    End Sub
    ''' <summary>
    ''' Maps the scrollbar value to a character index in proportion to the text length. Example:
    ''' 1001 characters with Value 5 and Maximum 10 gives (1000 × 5) / 10 = 500.
    ''' </summary>
    Private Sub VScrollBar1_Scroll(sender As Object, e As ScrollEventArgs) Handles ChatScrollBar.Scroll
        Dim prev As Integer = ChatScrollBar.Value
        Dim cursorPos As Integer = CInt(((ChatHistoryBox.Text.Count - 1) * ChatScrollBar.Value) / ChatScrollBar.Maximum)
        ChatHistoryBox.SelectionStart = cursorPos
        ChatHistoryBox.ScrollToCaret()
        SelectCHat()
        Me.Refresh()
    End Sub
    ''' <summary>
    ''' Only while the start panel is hidden: the bar is hidden and its Maximum is set to one step
    ''' per 857 characters. Example: 4284 characters give CInt(4285 / 857) = 5.
    ''' </summary>
    Private Sub setscrollbar()
        If Not StartPanel.Visible = True Then
            ChatScrollBar.Visible = False
            ChatScrollBar.Maximum = CInt((ChatHistoryBox.Text.Length + 1) / 857)
        End If
    End Sub

    Private AssistantTitle As String = ""
    ''' <summary>
    ''' Each wheel event moves the bar by at least one step, at most to its limits, and then scrolls
    ''' the text to the matching character offset as in the scrollbar handler. Example: a notch with
    ''' Delta 120 gives 120 / 65 ≈ 1.85, which is rounded to 2 when assigned to Value.
    ''' </summary>
    Private Sub txtChat_MouseWheel(sender As Object, e As MouseEventArgs) Handles ChatHistoryBox.MouseWheel
        If ChatScrollBar.Value > 0 And e.Delta > 0 Then
            If ChatScrollBar.Value - (Math.Max(e.Delta / 65, 1)) > 0 Then
                ChatScrollBar.Value -= (Math.Max(e.Delta / 65, 1))
            Else
                ChatScrollBar.Value = 0
            End If
            Dim prev As Integer = ChatScrollBar.Value
            Dim cursorPos As Integer = CInt(((ChatHistoryBox.Text.Count - 1) * ChatScrollBar.Value) / ChatScrollBar.Maximum)
            If cursorPos >= 0 Then
                ChatHistoryBox.SelectionStart = cursorPos
                ChatHistoryBox.ScrollToCaret()
                SelectCHat()
                Me.Refresh()
            End If
        ElseIf ChatScrollBar.Value < ChatScrollBar.Maximum And e.Delta < 0 Then
            If ChatScrollBar.Value + (Math.Max(Math.Abs(e.Delta / 65), 1)) < ChatScrollBar.Maximum Then
                ChatScrollBar.Value += (Math.Max(Math.Abs(e.Delta / 65), 1))
            Else
                ChatScrollBar.Value = ChatScrollBar.Maximum
            End If
            Dim prev As Integer = ChatScrollBar.Value
            Dim cursorPos As Integer = CInt(((ChatHistoryBox.Text.Count - 1) * ChatScrollBar.Value) / ChatScrollBar.Maximum)
            If cursorPos >= 0 Then
                ChatHistoryBox.SelectionStart = cursorPos
                ChatHistoryBox.ScrollToCaret()
                SelectCHat()
                Me.Refresh()
            End If

        End If

    End Sub

#End Region


#Region "Profitability Section"
    ''' <summary>
    ''' Blocks the UI thread polling the controller until a new reply arrives: up to 42 rounds of 7
    ''' checks, with an 899 ms sleep after each miss. That is at most 294 checks, about 264 seconds.
    ''' While waiting, the input box shows a growing progress string in a larger font, and both are
    ''' reset at the end.
    ''' </summary>
    Private Sub getmessage()
        Dim currentsize As Single = InputBox.Font.Size
        Dim fontcopy As Font = InputBox.Font.Clone
        InputBox.Font = New Font(fontcopy.FontFamily, 19, FontStyle.Regular)
        InputBox.Text = ""
        Dim MSGretrieved As Boolean = False
        Dim attemptNumber As Integer = 0
        While MSGretrieved = False And attemptNumber < 42
            attemptNumber += 1
            For attemptfind = 0 To 6
                ' Exit For leaves only the inner loop; the While keeps polling until a reply
                ' arrives or the attempts run out.
                If controller.MessageAbort Then
                    controller.MessageAbort = False
                    AssistandAppendMessage("system", "STOPPED pulling this answer. Please try again.", DateTime.Now)
                    Exit For
                End If
                Dim response As GPT_Message = controller.get_messages
                ' A response counts as new only when it exists and its timestamp differs from the
                ' last one accepted.
                If Not response Is Nothing AndAlso Not ReicievedMessageTime = response.Timestamp Then
                    AssistandAppendMessage(response.Role, response.Content, response.Timestamp)
                    ReicievedMessageTime = response.Timestamp
                    MSGretrieved = True
                    Exit For
                Else
                    InputBox.Text = ""
                    For i = 0 To attemptfind
                        InputBox.Text += ChrW(183)
                    Next

                    InputBox.Text += ChrW(124)
                    InputBox.SelectionStart = ChatHistoryBox.Text.Length
                    Me.Refresh()
                End If
                ' Thread.Sleep freezes the form, which is why each pass calls Me.Refresh to
                ' repaint the progress text.
                Thread.Sleep(899)
            Next

        End While
        InputBox.Text = ""
        InputBox.Font = fontcopy

        SelectCHat()
        Me.Refresh()
    End Sub
    ''' <summary>
    ''' Empties and focuses the input box; it runs after every render, so anything typed is
    ''' discarded whenever the chat redraws.
    ''' </summary>
    Private Sub SelectCHat()
        InputBox.Text = ""
        InputBox.SelectionStart = 0
        InputBox.Select()
    End Sub

    ''' <summary>
    ''' Bound to Click, not TextChanged, so clicking the history returns focus to the input box.
    ''' </summary>
    Private Sub txtChat_TextChanged(sender As Object, e As EventArgs) Handles ChatHistoryBox.Click
        SelectCHat()

    End Sub

#End Region

#Region "Layout Shift"
    ''' <summary>
    ''' Switches from the start screen to the chat layout; ChangeLayout2 below does the same except
    ''' that it leaves WelcomeOverlayPanel as it is.
    ''' </summary>
    Private Sub ChangeLayout()
        InputPanel.Visible = True
        StartPanel.Visible = False
        InputBox.Visible = True
        LeftMarginPanel.BackColor = Color.White
        RightMarginPanel.BackColor = Color.White
        WelcomeOverlayPanel.Visible = False
    End Sub
    Private Sub ChangeLayout2()
        InputPanel.Visible = True
        StartPanel.Visible = False
        InputBox.Visible = True
        LeftMarginPanel.BackColor = Color.White
        RightMarginPanel.BackColor = Color.White
    End Sub


    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles SendFromInputButton.Click
        SendMessage(RichInputBox.Text.Trim, , False)
    End Sub

    ''' <summary>
    ''' The first key press clears the placeholder text, and the send button hides once real text is
    ''' present. Enter without Shift sends the trimmed text and suppresses the key.
    ''' </summary>
    Private Sub RichTextBox1_KeyDOWN(sender As Object, e As KeyEventArgs) Handles RichInputBox.KeyDown
        If RichInputBox.Text = "Enter your GPT Prompt..." Then
            RichInputBox.Text = ""
        End If
        If Not RichInputBox.Text = "" Then
            If Not RichInputBox.Text = "Enter your GPT Prompt..." Then
                SendFromInputButton.Visible = False
            End If
        End If
        If e.KeyCode = Keys.Enter AndAlso Not e.Shift Then
            SendMessage(RichInputBox.Text.Trim, , False)
            e.SuppressKeyPress = True
        End If
        If RichInputBox.Text = "Enter your GPT Prompt..." Then
            RichInputBox.ForeColor = Color.DimGray
        Else
            RichInputBox.ForeColor = Color.Black
        End If

    End Sub

    ''' <summary>
    ''' Clears this placeholder only when the box holds exactly this text.
    ''' </summary>
    Private Sub richclick(sender As Object, e As EventArgs) Handles RichInputBox.Click
        If RichInputBox.Text = "Reply back to your questions..." Then
            RichInputBox.Text = ""
        End If
    End Sub

    ''' <summary>
    ''' Opens an external web page through the system's default handler.
    ''' </summary>
    Private Sub Button1_Click_1(sender As Object, e As EventArgs) Handles HelpButton.Click
        System.Diagnostics.Process.Start("https://www.digitalocean.com/pricing/gpu-droplets-legacy")
    End Sub

    ''' <summary>
    ''' Works on the list in place. The first "work new designsection = " line that mentions "based"
    ''' is split into the section name and its base, the base going into NceLem. Without one, the
    ''' first "edit designsection =" line is split the same way and then removed. When either was
    ''' found, the base is appended to the first line containing "work newdesignsection" and one of
    ''' the keyword literals.
    ''' </summary>
    Private Sub ClearCreateNewDesignSectionLEM(ByRef MsgSend As List(Of String))
        If MsgSend Is Nothing Then Exit Sub
        If MsgSend.Count = 0 Then Exit Sub
        Dim NewLEMCreated As Boolean = False
        Dim NceLem As String = ""
        For i = 0 To MsgSend.Count - 1
            ' Lines ending in this literal character have trailing ChrW(&HAF) characters trimmed
            ' before they are tested.
            If MsgSend(i).EndsWith("。") Then
                MsgSend(i) = MsgSend(i).TrimEnd(ChrW(&HAF))
            End If
            If MsgSend(i).ToLower.StartsWith("work new designsection = ") Then
                If MsgSend(i).ToLower.Contains("based") Then
                    MsgSend(i) = TrimWithText(MsgSend(i), NceLem)
                    NewLEMCreated = True
                    Exit For
                End If
            End If
        Next

        If NewLEMCreated = False Then
            Dim DesignSectionLocation As Integer = -1
            For code = 0 To MsgSend.Count - 1
                If MsgSend(code).ToLower.StartsWith("edit designsection =") Then
                    MsgSend(code) = TrimWithText(MsgSend(code), NceLem)
                    DesignSectionLocation = code
                    NewLEMCreated = True
                    Exit For
                End If
            Next
            ' The edit line is removed after its base has been taken, so it is no longer part of
            ' MsgSend.
            If DesignSectionLocation >= 0 Then
                MsgSend.RemoveAt(DesignSectionLocation)
            End If
        End If

        If NewLEMCreated = True Then
            Dim commandLocation As Integer = -1

            For code = 0 To MsgSend.Count - 1 ' this code writes it in if the command = work newdesignsection this is a new lem for this project /based on control file

                If MsgSend(code).ToLower.Contains("work newdesignsection") AndAlso (MsgSend(code).ToLower.Contains("based") _
                Or MsgSend(code).ToLower.Contains("邊坡 = 名稱") Or MsgSend(code).ToLower.Contains("工作新設計剖面")) Then

                    commandLocation = code
                    Exit For
                End If
            Next
            ' Lines that already contain "based on" get ": " plus the base; other matched lines
            ' get the other separator literal plus the base.
            If commandLocation >= 0 Then
                If MsgSend(commandLocation).ToLower.Contains("based on") Then
                    MsgSend(commandLocation) += ": " + NceLem
                Else
                    MsgSend(commandLocation) += "， 基于 : " + NceLem
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Splits a on the first lowercase "based on", returning the trimmed text before it and putting
    ''' the trimmed text from six characters after its start into b. The search is case-sensitive,
    ''' so "Based on" is not found, b becomes empty and a is returned unchanged. Example: "A based
    ''' on B" returns "A" with b = "on B".
    ''' </summary>
    Private Function TrimWithText(ByVal a As String, ByRef b As String) As String
        ' Find the position of the substring "Based on"
        Dim startIndex As Integer = a.IndexOf("based on")

        ' Check if "Based on" exist in the string
        If startIndex <> -1 Then
            ' Take everything before "Based on"
            Dim ReturnLEMName = a.Substring(0, startIndex).Trim

            ' Take everything from 6 characters after the start of "Based on"
            b = a.Substring(startIndex + 6).Trim
            Return ReturnLEMName
        Else
            b = ""
            Return a
        End If
    End Function
    ''' <summary>
    ''' Passes straight to the controller's SaveConvertationInstance; no state in this form is
    ''' changed.
    ''' </summary>
    Private Sub BTN_Develop_Save_Train_Click(sender As Object, e As EventArgs) Handles SaveTrainButton.Click
        controller.SaveConvertationInstance()
    End Sub
#End Region

End Class
