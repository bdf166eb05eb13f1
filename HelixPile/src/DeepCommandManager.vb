''' <summary>
''' Keeps one shared list of DeepCommand objects, registered through AddCommand with no duplicate
''' check, so that checking one command leaves every other one unchecked. The string constants are
''' names to match against each command's name, and the instance constructor and DoNothing do no
''' work. PushButton first clears every command through ResetAllCommand; when its flag is True, it
''' then checks only the first command whose name matches, and when its flag is False, everything
''' stays cleared. IsActive returns the status of the first matching command, and returns True for a
''' name that is not registered. IsDrawButtonPushed returns True only when no registered command is
''' checked, and also when the list is empty.
''' </summary>
Public Class DeepCommandManager


    Public Const PUSH_SELECT = "PushSelect"
    Public Const PUSH_DRAW = "PushDraw"
    Public Const PUSH_ERASE = "PushErase"
    Public Const PUSH_SPLIT = "PushSplit"
    Public Const PUSH_ADD_WALL = "PushAddWall"
    Public Const PUSH_ADD_TIEBACK = "PushAddTieback"
    Public Const PUSH_ADD_STRUT = "PushAddStrut"
    Public Const PUSH_ADD_RAKER = "PushAddRaker"
    Public Const PUSH_ADD_SLAB = "PushAddSlab"
    Public Const PUSH_ADD_FIXITY = "PushAddFixity"
    Public Const PUSH_ADD_SPRING = "PushAddSpring"
    Public Const PUSH_ADD_SURCHARGE = "PushAddSurcharge"
    Public Const PUSH_ADD_POINTLOAD = "PushAddPointLoad"
    Public Const PUSH_ADD_WALLSURCHARGE = "PushAddWallSurcharge"
    Public Const PUSH_ADD_WALL_LINELOAD = "PushAddWallLineLoad"
    Public Const PUSH_EXCAVATE = "PushExcavate"
    Public Const PUSH_BACKFILL = "PushBackfill"
    Public Const PUSH_AUTODESIGN = "PushAutodesign"
    Public Const PUSH_AUTODESIGN_GEO = "PushAutoDesignGEO"
    Public Const PUSH_ADD_FOOTING = "PushAddFooting"
    Public Const PUSH_ADD_BUILDING = "PushAddBuilding"

    Public Const PUSH_ADD_PRESCRIBED = "PushAddPrescribed"
    Public Const PUSH_ADD_MOMENT = "PushAddMoment"

    Public Const ZOOM_MOVE_BUTTON = "ZoomMoveButton"

    Public Const PUSH_DESIGN_SUPPORT = "PushDesignSupport"
    Public Const PUSH_DESIGN_WALL = "PushDesignWall"
    Public Const PUSH_ADD_NAIL = "PushAddSoilNail"
    Public Const PUSH_ADD_NAILGROUP = "PushAddSoilNailGroup"

    Public Const PUSH_ADD_LEFTWALL = "PushAddLeftWall"
    Public Const PUSH_ADD_RIGHTWALL = "PushAddRightWall"
    Public Const PUSH_ADD_SLOPERECT = "PushAddSlopeRect"
    Public Const PUSH_ADD_SLOPERADIUS = "PushAddSlopeRadius"
    Public Const PUSH_ADD_SLOPERADIUS_SINGLE = "PushAddSlopeRadiusSingle"
    Public Const PUSH_ADD_SLOPECENTER = "PushAddSlopeCenter"
    Public Const PUSH_DRAW_WATER = "PushDrawWater"
    Public Const PUSH_DRAW_CUSTOMLAYER = "PushDrawCustomLayer"
    Public Const PUSH_DRAW_CUSTOMSLOPE = "PushDrawCustomSlope"
    Public Const PUSH_ADD_SLOPEBLOCK = "PushAddSlopeBlock"
    Public Const PUSH_DRAW_WATERPOREPRESSURELINE = "PushDrawWaterPorePressureLine"

    Public Const PUSH_ADD_WALEBEAM = "PushAddWaleBeam"
    Public Const PUSH_ADD_UNIFORMAREALOAD = "PushAddUniformAreaLoad"
    Public Const PUSH_ADD_SOILREINFORCEMENT = "PushAddSoilReinforcement"
    Public Const PUSH_ADD_SOILREINFORCEMENTGROUP = "PushAddSoilReinforcementGroup"
    Public Const PUSH_ADD_SOILNAILINGFACE = "PushAddSoilNailingFace"
    Public Const PUSH_ADD_MSEWALL = "PushAddMSEWall"
    Public Const PUSH_ADD_PILE = "PushAddPile"
    Public Const PUSH_DRAW_PILECAP = "PushDrawPileCap"

    Public Sub New()

    End Sub


    Public Sub DoNothing()



    End Sub

    Private Shared _commands As New System.Collections.ArrayList

    Public Shared Sub AddCommand(ByRef command As DeepCommand)
        _commands.Add(command)
    End Sub

    Public Shared Sub ResetAllCommand()
        Dim enumerator As System.Collections.IEnumerator

        enumerator = _commands.GetEnumerator

        Do While enumerator.MoveNext
            CType(enumerator.Current, DeepCommand).SetStatus(False)
        Loop

    End Sub

    Public Shared Function IsActive(ByVal name As String) As Boolean
        Dim status As Boolean = True
        Dim enumerator As System.Collections.IEnumerator

        enumerator = _commands.GetEnumerator

        Do While enumerator.MoveNext And status = True
            Dim cmdElement As DeepCommand = CType(enumerator.Current, DeepCommand)
            If cmdElement.GetName.Equals(name) Then
                status = cmdElement.GetStatus
            End If
        Loop

        Return status
    End Function

    Public Shared Sub PushButton(ByVal name As String, ByVal status As Boolean)

        ResetAllCommand()

        Dim found As Boolean = True
        Dim enumerator As System.Collections.IEnumerator

        If status = True Then
            enumerator = _commands.GetEnumerator
            Do While enumerator.MoveNext And found = True
                Dim cmdElement As DeepCommand = CType(enumerator.Current, DeepCommand)
                If cmdElement.GetName.Equals(name) Then
                    found = False
                    cmdElement.SetStatus(True)
                End If
            Loop
        End If

    End Sub

    Public Shared Function IsDrawButtonPushed() As Boolean

        Dim all_unchecked As Boolean = True
        Dim enumerator As System.Collections.IEnumerator

        enumerator = _commands.GetEnumerator
        Do While enumerator.MoveNext And all_unchecked = True
            Dim cmdElement As DeepCommand = CType(enumerator.Current, DeepCommand)
            If IsActive(cmdElement.GetName) Then
                all_unchecked = False
            End If
        Loop

        Return all_unchecked
    End Function

End Class
