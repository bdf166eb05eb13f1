Imports Newtonsoft.Json.Linq

''' <summary>
''' Chat client that picks a remote assistant, keeps one conversation thread whose id is saved in a
''' file under the documents folder, posts user messages to it, starts runs and reads back the
''' newest reply. Key and SelectedAssistant are Shared, so every instance sends the same credential
''' and works with the same chosen assistant, while the remaining state is per instance.
''' </summary>
Public Class MOD_AI_Chat_Client
    ''' <summary>
    ''' Set to True by GetResopnses as soon as one message from the thread has been parsed; nothing
    ''' in this class resets it.
    ''' </summary>
    Public Shared opened As Boolean = False
    Public Shared Locked As Boolean = False
    ''' <summary>
    ''' Credential text placed after a prefix in the Authorization header of every request. Retrieve
    ''' and RetrieveKeyLocally append to it rather than replace it, and because it is Shared the
    ''' result is seen by all instances.
    ''' </summary>
    Private Shared Key As String = TextDecoder.Decode("", 58677)
    ''' <summary>
    ''' Text prepended to QueryInstructions whenever more than one assistant matches, ahead of the
    ''' numbered list built by CreateAssistantQuery.
    ''' </summary>
    Public GPT_Receptionist_instructions As String = TextDecoder.Decode("", 57442)
    ''' <summary>
    ''' Set by get_messages when a reply carries the selection marker; while True, CreateMessage and
    ''' SendMessage_NoThread add an extra reason text to what they send.
    ''' </summary>
    Private isAgentSelectionFinal As Boolean = False
    ''' <summary>
    ''' Holds the text returned by the thread-less fallback in CreateMessage once its retries run
    ''' out.
    ''' </summary>
    Public messagereturned As String = ""
    ''' <summary>
    ''' Local copy of the thread's messages, rebuilt from scratch by GetResopnses and read by
    ''' SelectResponse.
    ''' </summary>
    Private conversation As New List(Of GPT_Message)
    ''' <summary>
    ''' Empty until load_threadID or CreateThread fills it. load_threadID puts a prefix back in
    ''' front of the saved part, and save_threadID stores only the part after the separator.
    ''' </summary>
    Private threadID As String = ""
    ''' <summary>
    ''' Prompt for the receptionist: the receptionist instructions followed by one line per
    ''' candidate assistant.
    ''' </summary>
    Public QueryInstructions As String = ""
    ''' <summary>
    ''' 0 means the assistant must be chosen again on the next SelectAssistant. 1 means only one
    ''' assistant matched and was used directly. 2 means several matched and the receptionist path
    ''' was taken.
    ''' </summary>
    Public UseReseptionist As Int32 = 0
    ''' <summary>
    ''' Last question passed to SendMessage_Query, kept so get_messages can send it again after a
    ''' reselection.
    ''' </summary>
    Public OpenAi_question As New GPT_Message
    ''' <summary>
    ''' Set when SendMessage_Query fails anywhere in its chain; nothing here clears it.
    ''' </summary>
    Public CouldNotConnect As Boolean = False
    ''' <summary>
    ''' Set by SendMessage_NoThread when it gives up or the server returns one of the configured
    ''' stop codes.
    ''' </summary>
    Public MessageAbort As Boolean = False
    ''' <summary>
    ''' Substring an assistant's name field must contain to be offered when no explicit filter is
    ''' given. CreateAssistantQuery also strips it from the text shown to the receptionist.
    ''' </summary>
    Public selection As String = TextDecoder.Decode("", 60368)
    ''' <summary>
    ''' Candidates matching the current filter, in the service's order; their positions are the
    ''' numbers the receptionist answers with.
    ''' </summary>
    Private Assistants As New List(Of PickAssistant)
    ''' <summary>
    ''' Assistant whose ID runs each thread and whose settings drive the fallback request. It is
    ''' Shared, so a choice made by one instance applies to all.
    ''' </summary>
    Private Shared SelectedAssistant As OpenAI_Assistant


    ''' <summary>
    ''' One chat turn as kept locally; Timestamp decides which message SelectResponse treats as the
    ''' newest.
    ''' </summary>
    Public Class GPT_Message
        Public Property Role As String
        Public Property Content As String
        Public Property Timestamp As DateTime
    End Class

    ''' <summary>
    ''' Its members take the values 0, 1 and 2 in order, the same numbers that are assigned to
    ''' UseReseptionist.
    ''' </summary>
    Public Enum ReceptionistState

        Unselected
        Selected_No_Receptionist
        Selected_With_Receptionist
    End Enum

    ''' <summary>
    ''' Pairs an assistant ID with the name text used both for filtering and for the receptionist's
    ''' list.
    ''' </summary>
    Public Class PickAssistant
        Public description As String
        Public ID As String

        Public Sub New()
        End Sub

        Public Sub New(AssistantID As String, Assistant_name As String)
            ID = AssistantID
            description = Assistant_name

        End Sub
    End Class
    ''' <summary>
    ''' Settings of one assistant as read from the service. Tools, tool resources, metadata and
    ''' response format are kept as raw text and only turned into JSON by SendMessage_NoThread.
    ''' </summary>
    Public Class OpenAI_Assistant
        Public Name, ID, instructions, Model As String
        Public top_p, Temperature As Double
        Public response_format As String
        Public tools As String
        Public Tools_Resorses As String
        Public metadata As String

        Public Sub New()
            ' Parameterless instances start with the built-in default model.
            Model = TextDecoder.Decode("", 61636)
        End Sub

        Public Sub New(AssistantID As String, Assistant_name As String, Assistant_model As String, Assistant_Instrtuctions As String,
                       Assistant_tools As String, Assistant_top_p As String, Assistant_temperature As String,
                      Assistant_reasoning_effort As String, Assistant_tool_resources As String, Assistant_metadata As String, Assistant_response_format As String, Optional selectassistanmodel As Boolean = False)
            ' The default model stays unless selectassistanmodel is True. RetrieveAssistant passes
            ' False, so assistants loaded there keep the default rather than the model the service
            ' reports.
            Model = TextDecoder.Decode("", 60153)
            Try
                If selectassistanmodel = True Then
                    Model = Assistant_model
                End If

                instructions = Assistant_Instrtuctions
                ID = AssistantID
                Name = Assistant_name
                ' top_p and Temperature arrive as strings and are converted implicitly using the
                ' current culture. If that throws, the Catch below leaves every field assigned
                ' after that point at Nothing, while instructions, ID and Name are already set.
                top_p = Assistant_top_p
                Temperature = Assistant_temperature
                response_format = Assistant_response_format
                Tools_Resorses = Assistant_tool_resources
                metadata = Assistant_metadata
            Catch ex As Exception

            End Try
        End Sub
    End Class
    ''' <summary>
    ''' Appends rather than assigns, so calling it twice with "ab" leaves Key ending in "abab".
    ''' </summary>
    Public Shared Sub Retrieve(agent As String)
        Key += agent

    End Sub
    ''' <summary>
    ''' Overload used for throwaway lists such as the receptionist request; it leaves the instance
    ''' conversation untouched.
    ''' </summary>
    Private Sub AppendMessage(conversation As List(Of GPT_Message), role As String, content As String, datetime As DateTime)
        Dim msg As New GPT_Message With {.Role = role, .Content = content, .Timestamp = datetime}
        conversation.Add(msg)
    End Sub
    ''' <summary>
    ''' Overload that adds to the instance conversation, which GetResopnses fills one message at a
    ''' time.
    ''' </summary>
    Private Sub AppendMessage(MSG_role As String, MSG_content As String, MSG_date As DateTime)
        Dim msg As New GPT_Message With {.Role = MSG_role, .Content = MSG_content, .Timestamp = MSG_date}
        conversation.Add(msg)
    End Sub
    ''' <summary>
    ''' Wraps the text in a message and only runs assistant selection; nothing is posted to the
    ''' thread here.
    ''' </summary>
    Public Sub Send_User_Message(MSG_role As String, MSG_content As String, MSG_date As DateTime)
        Dim conversation As New GPT_Message With {.Role = MSG_role, .Content = MSG_content, .Timestamp = MSG_date}
        SelectAssistant(conversation)

    End Sub
    ''' <summary>
    ''' Full send path: load the key, remember the question, choose or keep the assistant (which may
    ''' replace the thread), post the message to the thread, then start a run. The reply is read
    ''' later through get_messages.
    ''' </summary>
    Public Sub SendMessage_Query(ByRef UserMessage As GPT_Message, Optional AssistantString As String = "")
        Try
            ' The locally stored key is read only when the analysis check is off.
            If Not UnitConversions.AnalysisCheckEnabled Then
                RetrieveKeyLocally()
            End If
            ' Saved before selection so get_messages can repeat this exact question if the reply
            ' calls for a new selection.
            OpenAi_question = UserMessage
            If AssistantString = "" Then
                SelectAssistant(UserMessage)
            Else
                SelectAssistant(UserMessage, AssistantString)
            End If

            ' Order matters: SelectAssistant may delete and recreate the thread, so the message
            ' must be posted afterwards to land in the new threadID.
            CreateMessage(threadID, UserMessage)
            RunThreadWithAssistant(threadID, SelectedAssistant.ID)
        Catch ex As Exception
            ' Any failure in selection, posting or running ends up here; the user is told once and
            ' CouldNotConnect records it.
            MsgBox(TextDecoder.Decode("", 57520))
            CouldNotConnect = True
        End Try
    End Sub
    ''' <summary>
    ''' Rebuilds the assistant choice from scratch with the default filter and starts a new thread,
    ''' without sending anything. Needs at least one matching assistant, since the single-match
    ''' branch reads item 0.
    ''' </summary>
    Public Sub resetClient()
        QueryInstructions = ""
        RetrieveAssistants()

        ' With several candidates only the prompt is built here. Unlike SelectAssistant, no
        ' receptionist request is sent, so SelectedAssistant keeps its previous value.
        If Assistants.Count > 1 Then
            UseReseptionist = 2
            QueryInstructions += GPT_Receptionist_instructions
            CreateAssistantQuery(Assistants)

        Else
            RetrieveAssistant(Assistants.Item(0).ID)
            UseReseptionist = 1
        End If
        CreateThreadController()


    End Sub
    ''' <summary>
    ''' Reads the thread, takes its newest message and post-processes it. Returns Nothing when the
    ''' newest message has the excluded role, when the reply triggered a reselection and resend, or
    ''' when anything throws, including an empty thread that makes SelectResponse fail.
    ''' </summary>
    Public Function get_messages() As GPT_Message

        Try
            GetResopnses(threadID)
            Dim FinalResposne As GPT_Message = SelectResponse()

            ' Everything from the first cut marker onward is dropped, so "answer" & marker &
            ' "tail" becomes "answer".
            If FinalResposne.Content.Contains(TextDecoder.Decode("", 61813)) Then
                FinalResposne.Content = FinalResposne.Content.Substring(0, FinalResposne.Content.IndexOf(TextDecoder.Decode("", 61813)))
            End If
            If FinalResposne.Role = TextDecoder.Decode("", 61847) Then
                Return Nothing
            Else
                ' The selection marker in a reply means the chosen assistant is final.
                ' UseReseptionist goes back to 0, so the next SelectAssistant fetches assistants
                ' again and creates a new thread.
                If FinalResposne.Content.Contains(TextDecoder.Decode("", 61288)) Then
                    isAgentSelectionFinal = True
                    UseReseptionist = 0
                    FinalResposne.Content = FinalResposne.Content.Replace(TextDecoder.Decode("", 61288), "")
                    ' The reply is kept only if it is longer than the configured length and lacks
                    ' the third marker. Otherwise the saved question is sent again through the
                    ' full path and the caller gets Nothing.
                    If FinalResposne.Content.Length > BinaryResources.GetInt(42) And FinalResposne.Content.Contains(TextDecoder.Decode("", 61935)) = False Then
                        Return FinalResposne
                    Else
                        SendMessage_Query(OpenAi_question)
                        Return Nothing
                    End If
                Else
                    isAgentSelectionFinal = False
                    Return FinalResposne
                End If
            End If
        Catch ex As Exception
            Return Nothing
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Starts a fresh thread, deleting the previous one first when there is one. A failed delete
    ''' does not stop creation, and CreateThread saves the new id.
    ''' </summary>
    Public Sub CreateThreadController()
        If threadID <> "" Then
            Try
                DeleteThread(threadID)
                CreateThread()
            Catch ex As Exception
                CreateThread()
            End Try

        Else
            CreateThread()
        End If
    End Sub
    ''' <summary>
    ''' Returns the message with the latest Timestamp; on equal timestamps the earlier index wins
    ''' because the comparison is strict. For timestamps 5, 9, 9, 3 it returns item 1. Needs a
    ''' non-empty conversation.
    ''' </summary>
    Private Function SelectResponse() As GPT_Message
        Dim final_response As New GPT_Message
        Dim timestamp = conversation.Item(0).Timestamp
        Dim it As Int32 = 0
        For i = 0 To conversation.Count - 1
            If timestamp < conversation.Item(i).Timestamp Then
                it = i
                timestamp = conversation.Item(i).Timestamp
            End If
        Next
        Return conversation.Item(it)
    End Function
    ''' <summary>
    ''' Replaces conversation with the thread's messages when a thread is known; with an empty id
    ''' the old contents stay.
    ''' </summary>
    Private Sub GetResopnses(ByRef id As String)
        If id <> "" Then
            conversation.Clear()
            Dim messages_str As String = listmessages(threadID)
            ' The message list is taken from one property of the response. A failed download gives
            ' "", and the parse then throws to the caller.
            Dim messages As JArray = CType(JObject.Parse(messages_str)(TextDecoder.Decode("", 61937)), JArray)
            Dim final_response As New List(Of GPT_Message)
            ' Items whose content, role or creation time cannot be read are skipped silently, so
            ' conversation may end up shorter than the thread.
            For Each item As JObject In messages
                Try
                    Dim msg As String = item(TextDecoder.Decode("", 58316))(0)(TextDecoder.Decode("", 59682))(TextDecoder.Decode("", 63311)).ToString()
                    Dim role As String = item(TextDecoder.Decode("", 60145)).ToString()
                    Dim created_at = item(TextDecoder.Decode("", 58507)).ToString()
                    Dim date_at = UnixTimestampToDate(created_at)
                    AppendMessage(role, msg, date_at)
                    opened = True
                Catch ex As Exception

                End Try

            Next
        End If

    End Sub
    ''' <summary>
    ''' Counts seconds from the Unix epoch in UTC and returns the result in local time; 3600 gives
    ''' one hour past the epoch, shifted by the machine's offset. The string from GetResopnses is
    ''' converted implicitly to Double.
    ''' </summary>
    Public Function UnixTimestampToDate(ByVal unixTimestamp As Double) As DateTime
        Dim origin As DateTime = New DateTime(1970, 1, 1, 0, 0, 0, DateTimeKind.Utc)
        Return origin.AddSeconds(unixTimestamp).ToLocalTime()
    End Function

    ''' <summary>
    ''' Forces reselection on the next send and drops local messages; the remote thread is left as
    ''' it is.
    ''' </summary>
    Public Sub CLEARMessages()
        UseReseptionist = 0
        conversation.Clear()

    End Sub
    ''' <summary>
    ''' Creates an empty thread on the service; on success it stores the thread's id and writes it
    ''' to disk. Any failure leaves threadID unchanged and is not reported.
    ''' </summary>
    Private Sub CreateThread()
        Dim uri As String = TextDecoder.Decode("", 58217)
        Dim jsonData As String
        jsonData = ""
        Dim byteData As Byte() = System.Text.Encoding.UTF8.GetBytes(jsonData)
        Using client As New System.Net.WebClient()
            Try
                ' Add headers
                client.Headers(System.Net.HttpRequestHeader.Authorization) = TextDecoder.Decode("", 58938) & Key
                client.Headers.Add(TextDecoder.Decode("", 59985), TextDecoder.Decode("", 60414))
                client.Headers(System.Net.HttpRequestHeader.ContentType) = TextDecoder.Decode("", 59479)


                Dim Rec = client.UploadString(uri, TextDecoder.Decode("", 61895), jsonData)

                ' Only the presence of the id property is checked; no other part of the reply is
                ' used.
                Dim result As Dictionary(Of String, Object) = System.Text.Json.JsonSerializer.Deserialize(Of Dictionary(Of String, Object))(Rec)
                If result.ContainsKey(TextDecoder.Decode("", 60558)) Then
                    Dim data = result(TextDecoder.Decode("", 60558))
                    threadID = data.ToString
                    save_threadID()

                End If

            Catch ex As Exception
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Fetches a thread's raw JSON. Returns "" on an empty reply or a WebException, after logging
    ''' the error body or message to the console.
    ''' </summary>
    Private Function RetrieveThread(ByRef threadID As String) As String

        Dim uri As String = TextDecoder.Decode("", 62937) & threadID


        Try
            Using client As New System.Net.WebClient()
                ' Add headers
                client.Headers(System.Net.HttpRequestHeader.Authorization) = TextDecoder.Decode("", 63053) & Key
                client.Headers(System.Net.HttpRequestHeader.ContentType) = TextDecoder.Decode("", 63122)
                client.Headers.Add(TextDecoder.Decode("", 62861), TextDecoder.Decode("", 57760))
                Dim response As String = client.DownloadString(uri)
                If response <> "" Then
                    Return (response)
                End If

            End Using
        Catch ex As System.Net.WebException
            If ex.Response IsNot Nothing Then
                Using errorStreamReader As New System.IO.StreamReader(ex.Response.GetResponseStream())
                    Dim errorResponse As String = errorStreamReader.ReadToEnd()
                    System.Console.WriteLine(TextDecoder.Decode("", 58991) + errorResponse)
                End Using
            Else
                System.Console.WriteLine(TextDecoder.Decode("", 61609) + ex.Message)
            End If
        End Try
        Return ""

    End Function
    ''' <summary>
    ''' Builds its JSON by string concatenation around the role and content; the response is read
    ''' and discarded, and errors only go to the console.
    ''' </summary>
    Private Sub UpdateThread(ByRef threadID As String, ByRef message As GPT_Message)
        Dim posturi As String = TextDecoder.Decode("", 62275) + threadID
        Dim jsonData As String
        jsonData = TextDecoder.Decode("", 62206) + message.Role + TextDecoder.Decode("", 61901) + message.Content + TextDecoder.Decode("", 63216)
        Try
            Using client As New System.Net.WebClient()
                ' Add headers
                client.Headers(System.Net.HttpRequestHeader.Authorization) = TextDecoder.Decode("", 61683) + Key
                client.Headers(System.Net.HttpRequestHeader.ContentType) = TextDecoder.Decode("", 57377)
                client.Headers.Add(TextDecoder.Decode("", 58433), TextDecoder.Decode("", 59946))
                Dim response As String = client.DownloadString(posturi)
                If response <> "" Then
                End If
            End Using
        Catch ex As System.Net.WebException
            If ex.Response IsNot Nothing Then
                Using errorStreamReader As New System.IO.StreamReader(ex.Response.GetResponseStream())
                    Dim errorResponse As String = errorStreamReader.ReadToEnd()
                    System.Console.WriteLine(TextDecoder.Decode("", 61961) + errorResponse)
                End Using
            Else
                System.Console.WriteLine(TextDecoder.Decode("", 62752) + ex.Message)
            End If
        End Try
    End Sub
    ''' <summary>
    ''' Returns True only if the reply body contains the expected confirmation text; any other reply
    ''' or a WebException is logged and gives False. Other exception types propagate to
    ''' CreateThreadController, which still creates a new thread.
    ''' </summary>
    Private Function DeleteThread(ByRef threadID As String) As Boolean
        Dim request As System.Net.HttpWebRequest = CType(System.Net.WebRequest.Create(String.Format(TextDecoder.Decode("", 60177), threadID)), System.Net.HttpWebRequest)
        request.Method = TextDecoder.Decode("", 59359)
        request.Headers.Add(TextDecoder.Decode("", 60786), TextDecoder.Decode("", 62387) + Key)
        request.Headers.Add(TextDecoder.Decode("", 58043), TextDecoder.Decode("", 63255))
        request.ContentType = TextDecoder.Decode("", 58116)
        Try
            Using responseStream As System.IO.Stream = CType(request.GetResponse(), System.Net.HttpWebResponse).GetResponseStream()
                Using reader As New System.IO.StreamReader(responseStream)
                    Dim responseText As String = reader.ReadToEnd()
                    If (responseText.Contains(TextDecoder.Decode("", 63511))) Then
                        Return True
                    Else
                        System.Console.WriteLine(TextDecoder.Decode("", 59642) + responseText)
                    End If
                End Using
            End Using
        Catch ex As System.Net.WebException

            If ex.Response IsNot Nothing Then
                Using response = DirectCast(ex.Response, System.Net.HttpWebResponse)
                    Using reader As New System.IO.StreamReader(response.GetResponseStream())
                        Dim responseText As String = reader.ReadToEnd()
                        System.Console.WriteLine(TextDecoder.Decode("", 58555) + responseText)
                    End Using
                End Using
            Else
                System.Console.WriteLine(TextDecoder.Decode("", 60645) + ex.Message)
            End If
        End Try
        Return False
    End Function

    ''' <summary>
    ''' Posts one message to the thread. Failures retry after a pause: calls with retry 0 to 4
    ''' retry, so up to six posts in all, and the sixth failure switches to a thread-less request
    ''' whose text goes to messagereturned.
    ''' </summary>
    Private Sub CreateMessage(ByRef threadid As String, ByRef message As GPT_Message, Optional retry As Int32 = 0)
        Dim uri As String = TextDecoder.Decode("", 58544) & threadid & TextDecoder.Decode("", 63631)
        Dim reason As String = ""
        ' When the assistant choice is final, an extra reason text follows the content inside the
        ' body.
        If Me.isAgentSelectionFinal = True Then
            reason = TextDecoder.Decode("", 58429)
        End If
        Dim msgContent As String = message.Content
        ' The substitution chain runs before the text is spliced into the hand-built JSON body.
        ' The fallback below receives this substituted text, not the original.
        msgContent = msgContent.Replace(TextDecoder.Decode("", 61460), TextDecoder.Decode("", 58531)).Replace(TextDecoder.Decode("", 63130), "").Replace(TextDecoder.Decode("", 58972), "").Replace(TextDecoder.Decode("", 61047), TextDecoder.Decode("", 58725)).Replace(TextDecoder.Decode("", 62446), TextDecoder.Decode("", 58531)).Replace(TextDecoder.Decode("", 62382), TextDecoder.Decode("", 62402)).Replace(TextDecoder.Decode("", 62362), TextDecoder.Decode("", 58725))
        Dim json As String = TextDecoder.Decode("", 62125) & message.Role & TextDecoder.Decode("", 61869) & msgContent & TextDecoder.Decode("", 58725) & reason & TextDecoder.Decode("", 61880)
        Dim byteData As Byte() = System.Text.Encoding.UTF8.GetBytes(json)
        Using client As New System.Net.WebClient()

            Try
                client.Headers(System.Net.HttpRequestHeader.Authorization) = TextDecoder.Decode("", 57639) & Key
                client.Headers.Add(TextDecoder.Decode("", 63437), TextDecoder.Decode("", 59769))
                client.Headers(System.Net.HttpRequestHeader.ContentType) = TextDecoder.Decode("", 63611)
                Dim Rec = client.UploadString(uri, TextDecoder.Decode("", 59678), json)
                Dim result As Dictionary(Of String, Object) = System.Text.Json.JsonSerializer.Deserialize(Of Dictionary(Of String, Object))(Rec)
            Catch ex As Exception
                If retry < 5 Then
                    System.Threading.Thread.Sleep(BinaryResources.GetInt(41))
                    CreateMessage(threadid, message, retry + 1)
                ElseIf retry > 4 Then
                    messagereturned = SendMessage_NoThread(SelectedAssistant, msgContent, BinaryResources.GetInt(42))
                End If
            End Try
        End Using
    End Sub
    ''' <summary>
    ''' Thread-less request built from SelectedAssistant's settings plus the prompt. Returns the
    ''' collected output text, or "" after showing an error and setting MessageAbort.
    ''' </summary>
    Private Function SendMessage_NoThread(assistant As OpenAI_Assistant,
                                          prompt As String,
                                          Optional retry As Integer = 0) As String

        Dim uri As String = TextDecoder.Decode("", 58647)

        Dim reason As String = ""
        If Me.isAgentSelectionFinal = True Then
            reason = TextDecoder.Decode("", 60596)
        End If

        ' The reason text is appended after a separator and the whole string is trimmed, so with
        ' no reason any trailing whitespace from the separator is lost.
        Dim finalPrompt As String =
            (prompt & TextDecoder.Decode("", 60373) & reason).Trim()


        Dim RespFormat = BuildTextFormatJson(assistant.response_format)
        Dim toolsJson = NormalizeRawJsonOrEmpty(assistant.tools)
        Dim toolResJson = NormalizeRawJsonOrEmpty(assistant.Tools_Resorses)
        Dim metadataJson = NormalizeRawJsonOrEmpty(assistant.metadata)
        ' Invariant culture keeps the decimal point as a dot, so 0.7 is written as 0.7 even on
        ' systems that would print 0,7, and the body stays valid JSON.
        Dim tempStr As String = assistant.Temperature _
            .ToString(Globalization.CultureInfo.InvariantCulture)
        Dim topPStr As String = assistant.top_p _
            .ToString(Globalization.CultureInfo.InvariantCulture)


        ' The model property always comes first. Instructions are added only when not blank, and
        ' metadata and tools only when they parse as JSON, so malformed settings are left out
        ' rather than breaking the body.
        Dim props As New List(Of String) From {
            TextDecoder.Decode("", 57813) & System.Text.Json.JsonSerializer.Serialize(assistant.Model)
        }
        If Not String.IsNullOrWhiteSpace(assistant.instructions) Then
            ' Values are serialized, so quotes and line breaks in the text are escaped.
            props.Add(TextDecoder.Decode("", 57876) & System.Text.Json.JsonSerializer.Serialize(assistant.instructions))
        End If
        props.Add(TextDecoder.Decode("", 60106) & tempStr)
        props.Add(TextDecoder.Decode("", 61888) & topPStr)
        props.Add(TextDecoder.Decode("", 59816) & RespFormat & TextDecoder.Decode("", 60527))

        If metadataJson <> "" Then
            props.Add(TextDecoder.Decode("", 58194) & metadataJson)
        End If
        If toolsJson <> "" Then
            props.Add(TextDecoder.Decode("", 60072) & toolsJson)
        End If

        ' The prompt is serialized too and placed last in the property list.
        Dim inputJson As String =
            TextDecoder.Decode("", 59708) & System.Text.Json.JsonSerializer.Serialize(finalPrompt) & TextDecoder.Decode("", 62104)

        props.Add(inputJson)
        Dim requestBody As String =
            TextDecoder.Decode("", 62283) & String.Join(TextDecoder.Decode("", 60931), props) & TextDecoder.Decode("", 60527)

        Using client As New Net.WebClient()
            Try
                client.Encoding = Text.Encoding.UTF8
                client.Headers(System.Net.HttpRequestHeader.Authorization) =
                    TextDecoder.Decode("", 57498) & Key
                client.Headers(System.Net.HttpRequestHeader.ContentType) =
                    TextDecoder.Decode("", 59334)

                Dim resp As String = client.UploadString(uri, TextDecoder.Decode("", 61991), requestBody)

                Return GetResponseOutputText(resp)

            Catch wex As Net.WebException
                Dim code As Integer = -1
                Dim bodyText As String = ReadWebExceptionBody(wex, code)

                ' The three configured status codes stop at once without retry. The code stays -1
                ' when there was no HTTP response, so those cases go on to the retry rule.
                If code = BinaryResources.GetInt(65) OrElse
                code = BinaryResources.GetInt(2077) OrElse
                code = BinaryResources.GetInt(796) Then


                    MsgBox(TextDecoder.Decode("", 63143) & code & TextDecoder.Decode("", 61989) & bodyText)

                    MessageAbort = True
                    Return ""
                End If

                ' Other WebExceptions retry after a pause until retry reaches the configured
                ' limit; each retry rebuilds the whole body from the original prompt.
                If retry < BinaryResources.GetInt(42) Then
                    System.Threading.Thread.Sleep(BinaryResources.GetInt(41))
                    Return SendMessage_NoThread(assistant, prompt, retry + 1)
                End If


                MsgBox(TextDecoder.Decode("", 63689) & bodyText)
                MessageAbort = True
                Return ""

            Catch ex As Exception
                ' Non-web failures, such as a reply GetResponseOutputText cannot parse, use a
                ' separate retry limit.
                If retry < BinaryResources.GetInt(76) Then
                    System.Threading.Thread.Sleep(BinaryResources.GetInt(41))
                    Return SendMessage_NoThread(assistant, prompt, retry + 1)
                End If
                MsgBox(TextDecoder.Decode("", 59410) & ex.Message)
                MessageAbort = True
                Return ""
            End Try
        End Using

    End Function

    ''' <summary>
    ''' Returns the thread's message list JSON, or "" if a WebException occurs; other exceptions
    ''' reach the caller.
    ''' </summary>
    Private Function listmessages(ByRef threadID) As String
        Dim str_ As String = ""
        Dim uri As String = TextDecoder.Decode("", 58113) & threadID & TextDecoder.Decode("", 63473)

        Try
            Using client As New System.Net.WebClient()
                client.Headers(System.Net.HttpRequestHeader.Authorization) = TextDecoder.Decode("", 59559) & Key
                client.Headers(System.Net.HttpRequestHeader.ContentType) = TextDecoder.Decode("", 60560)
                client.Headers.Add(TextDecoder.Decode("", 61394), TextDecoder.Decode("", 58226))
                str_ = client.DownloadString(uri)
            End Using
        Catch ex As System.Net.WebException
        End Try
        Return str_
    End Function

    ''' <summary>
    ''' Same request shape as listmessages, used by SaveConvertationInstance; OpenAI_code is
    ''' concatenated into the address as given.
    ''' </summary>
    Private Function Add_Conv_To_Train_listmessages(ByRef OpenAI_code As Object) As String
        Dim str_ As String = ""
        Dim uri As String = TextDecoder.Decode("", 59831) & OpenAI_code & TextDecoder.Decode("", 61595)

        Try
            Using client As New System.Net.WebClient()
                client.Headers(System.Net.HttpRequestHeader.Authorization) = TextDecoder.Decode("", 57735) & Key
                client.Headers(System.Net.HttpRequestHeader.ContentType) = TextDecoder.Decode("", 61325)
                client.Headers.Add(TextDecoder.Decode("", 62084), TextDecoder.Decode("", 61521))
                str_ = client.DownloadString(uri)
            End Using
        Catch ex As System.Net.WebException
        End Try
        Return str_
    End Function

    ''' <summary>
    ''' Starts a run of the given assistant on the thread. The reply is parsed but not used and
    ''' errors are swallowed, so a failed start shows up only as no new reply in get_messages.
    ''' </summary>
    Private Sub RunThreadWithAssistant(ByRef threadID As String, ByRef assistantid As String)
        Dim uri As String = TextDecoder.Decode("", 60506) & threadID & TextDecoder.Decode("", 59268)
        Dim jsonData As String
        jsonData = TextDecoder.Decode("", 58254) & assistantid & TextDecoder.Decode("", 62167)
        Dim byteData As Byte() = System.Text.Encoding.UTF8.GetBytes(jsonData)
        Using client As New System.Net.WebClient()
            Try
                ' Add headers
                client.Headers(System.Net.HttpRequestHeader.Authorization) = TextDecoder.Decode("", 58467) & Key
                client.Headers.Add(TextDecoder.Decode("", 63037), TextDecoder.Decode("", 59529))
                client.Headers(System.Net.HttpRequestHeader.ContentType) = TextDecoder.Decode("", 63435)
                Dim Rec = client.UploadString(uri, TextDecoder.Decode("", 60229), jsonData)
                Dim result As Dictionary(Of String, Object) = System.Text.Json.JsonSerializer.Deserialize(Of Dictionary(Of String, Object))(Rec)
            Catch ex As Exception
            End Try
        End Using
    End Sub


    ''' <summary>
    ''' Loads the saved thread id on first use, then picks an assistant only while UseReseptionist
    ''' is 0. A fresh pick also replaces the thread, so each new selection starts an empty
    ''' conversation.
    ''' </summary>
    Public Sub SelectAssistant(ByRef messageInput As GPT_Message, Optional AssistantString As String = "")
        If threadID = "" Then
            load_threadID()
        End If
        If UseReseptionist = 0 Then
            QueryInstructions = ""
            ' A non-empty AssistantString replaces the default selection filter.
            RetrieveAssistants(AssistantString)

            ' Several matches go to the receptionist, which names one by its list position; a
            ' single match is used directly. With no match at all, Item(0) throws to the caller.
            If Assistants.Count > 1 Then
                UseReseptionist = 2
                QueryInstructions += GPT_Receptionist_instructions
                CreateAssistantQuery(Assistants, AssistantString)
                SendToReceptionist(QueryInstructions, messageInput)
            Else
                RetrieveAssistant(Assistants.Item(0).ID)
                UseReseptionist = 1
            End If
            CreateThreadController()
        End If


    End Sub
    ''' <summary>
    ''' Adds one line per matching assistant, numbered by its position in the full list. With three
    ''' assistants where only 0 and 2 match, the lines carry 0 and 2, so the numbers stay valid
    ''' indexes into Assistants.
    ''' </summary>
    Private Sub CreateAssistantQuery(ByRef IDssistants As List(Of PickAssistant), Optional searchstring As String = "")
        For i As Int32 = 0 To IDssistants.Count - 1
            If searchstring <> "" Then
                If (IDssistants.Item(i).description.Contains(searchstring)) Then
                    QueryInstructions &= TextDecoder.Decode("", 62698) & i & TextDecoder.Decode("", 62235) & IDssistants.Item(i).description.Replace(selection, "") & TextDecoder.Decode("", 59184)
                End If
            Else
                If (IDssistants.Item(i).description.Contains(selection)) Then
                    QueryInstructions &= TextDecoder.Decode("", 62698) & i & TextDecoder.Decode("", 62235) & IDssistants.Item(i).description.Replace(selection, "") & TextDecoder.Decode("", 59184)
                End If
            End If
        Next
    End Sub
    ''' <summary>
    ''' Sends the prompt and the user text as a two-message chat request and uses the text of the
    ''' first choice as an index into Assistants. A non-numeric or out-of-range answer throws, is
    ''' swallowed, and leaves SelectedAssistant as it was.
    ''' </summary>
    Private Sub SendToReceptionist(ByRef query As String, ByRef message As GPT_Message)
        Dim uri As String = TextDecoder.Decode("", 59928)
        Dim mesgs As New List(Of GPT_Message)
        AppendMessage(mesgs, TextDecoder.Decode("", 61179), query, DateTime.Now)
        AppendMessage(mesgs, TextDecoder.Decode("", 63082), message.Content, DateTime.Now)
        ' Wrap conversation for JSON
        Dim messagesList As New List(Of Object)
        For Each msg As GPT_Message In mesgs
            messagesList.Add(New With {
        .role = msg.Role,
        .content = msg.Content
    })
        Next
        Dim requestObj = New With {
    .model = TextDecoder.Decode("", 63354),
    .messages = messagesList
}
        Dim json As String = System.Text.Json.JsonSerializer.Serialize(requestObj)
        Using client As New System.Net.WebClient()
            Try
                ' Add headers
                client.Headers(System.Net.HttpRequestHeader.Authorization) = TextDecoder.Decode("", 62412) + Key
                client.Headers(System.Net.HttpRequestHeader.ContentType) = TextDecoder.Decode("", 63701)
                Dim Rec = client.UploadString(uri, TextDecoder.Decode("", 58901), json)
                Dim result As Dictionary(Of String, Object) = System.Text.Json.JsonSerializer.Deserialize(Of Dictionary(Of String, Object))(Rec)
                If result.ContainsKey(TextDecoder.Decode("", 59475)) Then
                    Dim choice = result(TextDecoder.Decode("", 59475))
                    Dim param = choice(0).ToString
                    Dim messageElement = System.Text.Json.JsonDocument.Parse(param).RootElement
                    Dim contentobject = messageElement.GetProperty(TextDecoder.Decode("", 61207)).GetProperty(TextDecoder.Decode("", 62771))
                    Dim content = contentobject.ToString
                    Try
                        RetrieveAssistant(Assistants.Item(content).ID)
                    Catch ex As Exception
                    End Try
                End If

            Catch ex As Exception
            End Try
        End Using
    End Sub
    ''' <summary>
    ''' Replaces Assistants with those whose name field contains the filter, or selection when no
    ''' filter is given. The list is cleared only after the download succeeds, so a WebException
    ''' keeps the previous candidates.
    ''' </summary>
    Public Sub RetrieveAssistants(Optional assistantstring As String = "")
        Dim uri As String = TextDecoder.Decode("", 59191)
        Try
            Using client As New Net.WebClient()
                client.Headers(System.Net.HttpRequestHeader.Authorization) = TextDecoder.Decode("", 58923) & Key
                client.Headers(System.Net.HttpRequestHeader.ContentType) = TextDecoder.Decode("", 57670)
                client.Headers.Add(TextDecoder.Decode("", 57928), TextDecoder.Decode("", 57718))
                Dim response As String = client.DownloadString(uri)
                Dim assists As JArray = CType(JObject.Parse(response)(TextDecoder.Decode("", 61768)), JArray)
                Assistants.Clear()
                For Each assist As JObject In assists
                    If assistantstring = "" Then
                        If DirectCast(assist.Item(TextDecoder.Decode("", 63080)).ToString, String).Contains(selection) Then
                            Assistants.Add(New PickAssistant(assist.Item(TextDecoder.Decode("", 57916)).ToString, assist.Item(TextDecoder.Decode("", 63080)).ToString))
                        End If
                    Else
                        If DirectCast(assist.Item(TextDecoder.Decode("", 63080)).ToString, String).Contains(assistantstring) Then
                            Assistants.Add(New PickAssistant(assist.Item(TextDecoder.Decode("", 57916)).ToString, assist.Item(TextDecoder.Decode("", 63080)).ToString))
                        End If
                    End If
                Next

            End Using
        Catch ex As System.Net.WebException
        End Try
    End Sub
    ''' <summary>
    ''' Loads one assistant's full settings into the Shared SelectedAssistant; a failed download or
    ''' a missing field leaves the previous value.
    ''' </summary>
    Private Sub RetrieveAssistant(ByRef AssistantID As String)
        Dim uri As String = TextDecoder.Decode("", 61870) & AssistantID
        Dim response As String = ""
        Try
            Using client As New Net.WebClient()
                client.Headers(System.Net.HttpRequestHeader.Authorization) = TextDecoder.Decode("", 60613) & Key
                client.Headers(System.Net.HttpRequestHeader.ContentType) = TextDecoder.Decode("", 59307)
                client.Headers.Add(TextDecoder.Decode("", 59466), TextDecoder.Decode("", 59401))
                response = client.DownloadString(uri)
                Try
                    Dim assist = JObject.Parse(response)
                    SelectedAssistant = New OpenAI_Assistant(assist.Item(TextDecoder.Decode("", 63458)).ToString, assist.Item(TextDecoder.Decode("", 57654)).ToString, assist.Item(TextDecoder.Decode("", 60513)).ToString, assist.Item(TextDecoder.Decode("", 60494)).ToString, assist.Item(TextDecoder.Decode("", 58249)).ToString, assist.Item(TextDecoder.Decode("", 62921)).ToString, assist.Item(TextDecoder.Decode("", 62281)).ToString, assist.Item(TextDecoder.Decode("", 60153)).ToString, assist.Item(TextDecoder.Decode("", 61397)).ToString, assist.Item(TextDecoder.Decode("", 62192)).ToString, assist.Item(TextDecoder.Decode("", 59567)).ToString, False)
                Catch ex As Exception
                End Try

            End Using
        Catch ex As System.Net.WebException
        End Try

    End Sub
    ''' <summary>
    ''' Writes the part of threadID after the separator character to the thread file, replacing any
    ''' earlier content; an id without that separator writes an empty line.
    ''' </summary>
    Private Sub save_threadID()
        Dim path = FileUtilities.GetDeepEXDocumentsFolder() & TextDecoder.Decode("", 61547) & UnitConversions.FileNameZ & TextDecoder.Decode("", 59939)
        Dim filename As String = path & TextDecoder.Decode("", 62512)
        Dim spl = Me.threadID.Split(ChrW(BinaryResources.GetInt(1087)))
        Dim id As String = ""
        If spl.Length > 1 Then
            id = spl(1)
        End If
        If Not IO.Directory.Exists(path) Then
            My.Computer.FileSystem.CreateDirectory(path)
        End If
        If Not IO.Directory.Exists(path & TextDecoder.Decode("", 61484)) Then
            My.Computer.FileSystem.CreateDirectory(path & TextDecoder.Decode("", 61484))
        End If
        ' Both branches leave the file holding just this id; the first branch also creates the
        ' file.
        If Not IO.File.Exists(filename) Then
            IO.File.Create(filename).Close()
            Dim file = My.Computer.FileSystem.OpenTextFileWriter(filename, True)
            file.WriteLine(id)
            file.Close()
        Else
            System.IO.File.WriteAllText(filename, "")
            Dim file = My.Computer.FileSystem.OpenTextFileWriter(filename, True)
            file.WriteLine(id)
            file.Close()
        End If

    End Sub
    ''' <summary>
    ''' Reads the saved thread file; the last non-empty line wins and gets the prefix back, so lines
    ''' "a", "", "b" give the prefix followed by "b". A missing file is created empty and leaves
    ''' threadID "".
    ''' </summary>
    Private Sub load_threadID()
        Dim path = FileUtilities.GetDeepEXDocumentsFolder() & TextDecoder.Decode("", 63046) & UnitConversions.FileNameZ & TextDecoder.Decode("", 63092)
        Dim filename As String = path & TextDecoder.Decode("", 58739)
        If Not IO.Directory.Exists(path) Then
            My.Computer.FileSystem.CreateDirectory(path)
        End If
        If Not IO.Directory.Exists(path & TextDecoder.Decode("", 63296)) Then
            My.Computer.FileSystem.CreateDirectory(path & TextDecoder.Decode("", 63296))
        End If
        If Not IO.File.Exists(filename) Then
            IO.File.Create(filename).Close()
            threadID = ""
        Else
            Dim lines As String() = IO.File.ReadAllLines(filename)
            For i As Int32 = 0 To lines.Length - 1
                Dim Line As String = lines(i)
                If Line <> "" Then
                    threadID = TextDecoder.Decode("", 62478) & Line
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Reads the key file only while Key equals the fixed text it is compared to, appending every
    ''' non-empty line in order. A missing file is created empty and Key stays unchanged.
    ''' </summary>
    Private Sub RetrieveKeyLocally()
        Dim path = FileUtilities.GetDeepEXDocumentsFolder() & TextDecoder.Decode("", 62006) & UnitConversions.FileNameZ & TextDecoder.Decode("", 62846)
        Dim filename As String = path & TextDecoder.Decode("", 63249)
        If Key = TextDecoder.Decode("", 62238) Then
            If Not IO.File.Exists(filename) Then
                IO.File.Create(filename).Close()
            Else
                Dim lines As String() = IO.File.ReadAllLines(filename)
                For i As Int32 = 0 To lines.Length - 1
                    Dim Line As String = lines(i)
                    If Line <> "" Then
                        Key += Line
                    End If
                Next
            End If
        End If
    End Sub

    ''' <summary>
    ''' Exports the current thread as a script: loads the thread id and key if needed, downloads all
    ''' messages, and writes a header with the assistant's instructions followed by one line per
    ''' message. The script is appended to a shared file and also written to a file named after the
    ''' thread, which is overwritten.
    ''' </summary>
    Public Sub SaveConvertationInstance()
        Dim path = FileUtilities.GetDeepEXDocumentsFolder() & TextDecoder.Decode("", 57554) & UnitConversions.FileNameZ & TextDecoder.Decode("", 58457)

        If threadID = "" Then
            load_threadID()
        End If
        If Key = TextDecoder.Decode("", 63304) Then
            RetrieveKeyLocally()
        End If
        Dim script As String = TextDecoder.Decode("", 57448)
        Dim rows As New List(Of String)
        Dim QRows As New List(Of String)
        Dim roles As New List(Of Int32)
        Dim filename As String = path & TextDecoder.Decode("", 61539)
        Dim rspn = Add_Conv_To_Train_listmessages(threadID)
        Dim rspn_json As JArray = CType(JObject.Parse(rspn)(TextDecoder.Decode("", 59021)), JArray)
        Dim asstid As String = ""
        ' Each message's assistant id is noted when present, so the last one seen decides which
        ' assistant is loaded below if none is selected yet.
        For Each item As JObject In rspn_json
            If item(TextDecoder.Decode("", 61092)) IsNot Nothing AndAlso item(TextDecoder.Decode("", 61092)).ToString <> "" Then
                asstid = item(TextDecoder.Decode("", 61092)).ToString
            End If
            ' rows, QRows and roles are filled together, so index i refers to the same message in
            ' each.
            rows.Add(item(TextDecoder.Decode("", 59377)).ToString)
            QRows.Add(item(TextDecoder.Decode("", 61219))(0)(TextDecoder.Decode("", 58840))(TextDecoder.Decode("", 60395)).ToString)
            roles.Add(item(TextDecoder.Decode("", 57503)).ToString)
        Next
        If SelectedAssistant Is Nothing Then
            RetrieveAssistant(asstid)
        End If
        script &= TextDecoder.Decode("", 63105) & SelectedAssistant.instructions.Replace(TextDecoder.Decode("", 57829), TextDecoder.Decode("", 59146)).Replace(TextDecoder.Decode("", 61734), "").Replace(TextDecoder.Decode("", 59561), TextDecoder.Decode("", 61217)).Replace(TextDecoder.Decode("", 61693), TextDecoder.Decode("", 59146)) & TextDecoder.Decode("", 62129)
        For i As Int32 = 0 To QRows.Count - 1
            script &= TextDecoder.Decode("", 57754) & rows.Item(i) & TextDecoder.Decode("", 59656) & QRows.Item(i).Replace(TextDecoder.Decode("", 57829), TextDecoder.Decode("", 59146)).Replace(TextDecoder.Decode("", 61734), "").Replace(TextDecoder.Decode("", 61693), TextDecoder.Decode("", 59146)).Replace(TextDecoder.Decode("", 59561), TextDecoder.Decode("", 61217)) & TextDecoder.Decode("", 62129)
        Next
        script &= TextDecoder.Decode("", 59811)
        If rspn <> "" Then
            rspn.Replace(TextDecoder.Decode("", 57829), TextDecoder.Decode("", 63741)).Replace(TextDecoder.Decode("", 61734), "").Replace(TextDecoder.Decode("", 61693), TextDecoder.Decode("", 63741))
            If Not IO.Directory.Exists(path) Then
                My.Computer.FileSystem.CreateDirectory(path)
            End If
            If Not IO.Directory.Exists(path & TextDecoder.Decode("", 60845)) Then
                My.Computer.FileSystem.CreateDirectory(path & TextDecoder.Decode("", 60845))
            End If
            ' Both branches append, so repeated exports pile up in the shared file.
            If Not IO.File.Exists(filename) Then
                IO.File.Create(filename).Close()
                Dim file = My.Computer.FileSystem.OpenTextFileWriter(filename, True)
                file.WriteLine(script)
                file.Close()
            Else
                Dim file = My.Computer.FileSystem.OpenTextFileWriter(filename, True)
                file.WriteLine(script)
                file.Close()
            End If
            ' The per-thread file holds only the latest export for that thread.
            Dim filename_user As String = path & TextDecoder.Decode("", 61915) & Me.threadID & TextDecoder.Decode("", 60099)
            If Not IO.File.Exists(filename_user) Then
                IO.File.Create(filename_user).Close()
                Dim file = My.Computer.FileSystem.OpenTextFileWriter(filename_user, True)
                file.WriteLine(script)
                file.Close()
            Else
                System.IO.File.WriteAllText(filename_user, script)
            End If


        End If
    End Sub

    ''' <summary>
    ''' Turns the stored response_format into JSON for the request. Text that starts with the
    ''' configured prefix is used as is when it parses. Otherwise, matched case-insensitively, one
    ''' keyword selects its own template and every other value, including empty or Nothing, gets the
    ''' default template.
    ''' </summary>
    Private Function BuildTextFormatJson(fmt As String) As String


        Dim s As String = (If(fmt, "")).Trim()

        If s.StartsWith(TextDecoder.Decode("", 63702)) Then
            Dim normalized = NormalizeRawJsonOrEmpty(s)
            If normalized <> "" Then Return normalized
        End If


        Select Case s.ToLowerInvariant()

            Case TextDecoder.Decode("", 61828)
                Return TextDecoder.Decode("", 58757)

            Case TextDecoder.Decode("", 58034), ""
                Return TextDecoder.Decode("", 62015)

            Case Else

                Return TextDecoder.Decode("", 62015)

        End Select
    End Function


    ''' <summary>
    ''' Returns "" for blank or unparsable input; otherwise the root element's raw text, which drops
    ''' outer whitespace but keeps the inner layout, so "  [1, 2]  " gives "[1, 2]".
    ''' </summary>
    Private Function NormalizeRawJsonOrEmpty(raw As String) As String
        If String.IsNullOrWhiteSpace(raw) Then Return ""
        Dim clean As String = raw.Trim()
        Try
            Using doc = System.Text.Json.JsonDocument.Parse(clean)
                Return doc.RootElement.GetRawText()
            End Using
        Catch
            Return ""
        End Try
    End Function


    ''' <summary>
    ''' Sets statusCode only when the exception carries an HTTP response; otherwise the caller's
    ''' value stays. Returns the error body, or the exception message when there is no body or it
    ''' cannot be read.
    ''' </summary>
    Private Function ReadWebExceptionBody(wex As System.Net.WebException, ByRef statusCode As Integer) As String
        Try
            Dim httpResp As System.Net.HttpWebResponse = TryCast(wex.Response, System.Net.HttpWebResponse)
            If httpResp IsNot Nothing Then
                statusCode = CInt(httpResp.StatusCode)
            End If

            If wex.Response Is Nothing Then Return wex.Message

            Using sr As New System.IO.StreamReader(wex.Response.GetResponseStream())
                Return sr.ReadToEnd()
            End Using
        Catch
            Return wex.Message
        End Try
    End Function


    ''' <summary>
    ''' Collects, in order, the text parts of output items that match the wanted type and role,
    ''' separated by line breaks; parts "A" and "B" give "A", a newline, then "B". A missing output
    ''' property gives "", and invalid JSON throws to the caller.
    ''' </summary>
    Private Function GetResponseOutputText(jsonText As String) As String
        Using doc = System.Text.Json.JsonDocument.Parse(jsonText)
            Dim sb As New System.Text.StringBuilder()
            Dim outProp As System.Text.Json.JsonElement
            If Not doc.RootElement.TryGetProperty(TextDecoder.Decode("", 62673), outProp) Then Return ""



            For Each item In outProp.EnumerateArray()
                Dim typeStr As String = ""
                Dim roleStr As String = ""

                ' Items missing type or role count as "" and are skipped.
                If item.TryGetProperty(TextDecoder.Decode("", 60565), Nothing) Then
                    typeStr = item.GetProperty(TextDecoder.Decode("", 60565)).GetString()
                End If
                If item.TryGetProperty(TextDecoder.Decode("", 63714), Nothing) Then
                    roleStr = item.GetProperty(TextDecoder.Decode("", 63714)).GetString()
                End If

                If typeStr = TextDecoder.Decode("", 58420) AndAlso roleStr = TextDecoder.Decode("", 60613) Then
                    Dim contentArr As System.Text.Json.JsonElement
                    If item.TryGetProperty(TextDecoder.Decode("", 60728), contentArr) Then
                        For Each part In contentArr.EnumerateArray()
                            If part.TryGetProperty(TextDecoder.Decode("", 60565), Nothing) AndAlso part.GetProperty(TextDecoder.Decode("", 60565)).GetString() = TextDecoder.Decode("", 60707) Then
                                If part.TryGetProperty(TextDecoder.Decode("", 63532), Nothing) Then
                                    If sb.Length > 0 Then sb.AppendLine()
                                    sb.Append(part.GetProperty(TextDecoder.Decode("", 63532)).GetString())
                                End If
                            End If
                        Next
                    End If
                End If
            Next

            Return sb.ToString()
        End Using
    End Function

End Class
