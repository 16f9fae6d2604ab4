' Models a turntable or transfer table cell on the layout panel: a ring or row of numbered tracks,
' each optionally linked to a cell on the element's border, and a bridge whose position joins one
' pair of tracks. A turntable position p joins track p to the opposite track (p + Tracks_Count/2)
' mod Tracks_Count, while a transfer-table position p joins tracks 2p and 2p+1; routing,
' hit-testing, drawing and the drivers all rely on this mapping. Movement requests from buttons,
' routes or a remote server go through DoOperation, which fixes RequiredPosition and starts a
' state machine. NextOperation advances that machine one track at a time, driven by timer expiries
' and driver completion callbacks, until CurrentPosition equals RequiredPosition. The driver layer
' either completes at once, pulses DCC binds for direction, 180 turn, target and motor, or drives
' a train decoder. Settings persist through binary serialization and XML, and the current position
' through a separate state XML.
Imports System.Runtime.Serialization
Imports System.Xml
Imports System.Drawing

<Serializable()> Public Class Turntable
    Inherits CellBase

    Private Const VERSION As Integer = 5

#Region "Properties"
    ''' <summary>
    ''' When True the element is a transfer table: positions run 0..Tracks_Count/2-1 and position p
    ''' serves tracks 2p and 2p+1. When False positions run 0..Tracks_Count-1 and position p serves
    ''' track p and its opposite track.
    ''' </summary>
    Private m_IsTransferTable As Boolean
    Public Property IsTransferTable() As Boolean
        Get
            Return m_IsTransferTable
        End Get
        Set(ByVal value As Boolean)
            ' Switching mode moves track exits to other border cells, so the exit binding is
            ' rebuilt before the element is marked dirty and redrawn.
            If value <> m_IsTransferTable Then
                m_IsTransferTable = value
                Tracks_RecreateBinding()
                Me.SetDirty()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Only used together with IsTransferTable. A vertical transfer table stacks its positions top
    ''' to bottom with tracks leaving left and right; a horizontal one spreads them left to right
    ''' with tracks leaving at the top and bottom.
    ''' </summary>
    Private m_IsVerticalTransfertable As Boolean
    Public Property IsVerticalTransfertable() As Boolean
        Get
            Return m_IsVerticalTransfertable
        End Get
        Set(ByVal value As Boolean)
            If value <> m_IsVerticalTransfertable Then
                m_IsVerticalTransfertable = value
                Tracks_RecreateBinding()
                Me.SetDirty()
            End If
        End Set
    End Property


    ''' <summary>
    ''' Read by NextOperation for turntables only: while a run is in progress the bridge keeps
    ''' turning the way it started, even if RequiredPosition changes meanwhile, instead of choosing
    ''' the shorter way again for each step.
    ''' </summary>
    Private m_KeepTurnDirection As Boolean = True
    Public Property KeepTurnDirection() As Boolean
        Get
            Return m_KeepTurnDirection
        End Get
        Set(ByVal value As Boolean)
            If value <> m_KeepTurnDirection Then
                m_KeepTurnDirection = value
                Me.SetDirty()
            End If
        End Set
    End Property


    ''' <summary>
    ''' Number of tracks, kept even and at least 2 by the setter; the constructor also sets 24
    ''' explicitly.
    ''' </summary>
    Private m_Tracks_Count As Integer = 24
    Public Property Tracks_Count() As Integer
        Get
            Return m_Tracks_Count
        End Get
        Set(ByVal value As Integer)
            ' Odd counts are refused because a turntable position pairs each track with the one
            ' Tracks_Count/2 further on, and a transfer table pairs tracks two by two.
            If value < 2 Then Throw New ApplicationException("Tracks_Count can't be less than 2!")
            If value Mod 2 <> 0 Then Throw New ApplicationException("Tracks_Count must be even number!")
            If m_Tracks_Count = value Then Exit Property
            ' Growing keeps the existing tracks; the new slots stay Nothing until the indexer
            ' creates them.
            If value > m_Tracks_Count Then
                ReDim Preserve m_Tracks(value - 1)
                m_Tracks_Count = value
            ElseIf value < m_Tracks_Count Then
                ' Tracks that are dropped get BeforeDelete before the array is cut, because
                ' afterwards nothing references them. Example: going from 24 to 16 tracks notifies
                ' indices 16 to 23.
                For i As Integer = value To m_Tracks_Count - 1
                    If m_Tracks(i) IsNot Nothing Then m_Tracks(i).BeforeDelete()
                Next
                ReDim Preserve m_Tracks(value - 1)
                m_Tracks_Count = value
            End If
            ' Clamp both positions into the new range. Example: a transfer table going from 24 to
            ' 8 tracks has 4 positions, so a current position of 7 becomes 0 and a required
            ' position of 9 falls back to that current position.
            Dim positions As Integer = If(IsTransferTable, value \ 2, value)
            If m_CurrentPosition >= positions Then m_CurrentPosition = 0
            If m_RequiredPosition >= positions Then m_RequiredPosition = m_CurrentPosition
            ' Exit assignment depends on the count, so it is recomputed last, once the array has
            ' its final size.
            Tracks_RecreateBinding()
            Me.SetDirty()
        End Set
    End Property

    Private m_Tracks() As TurntableTrack
    ''' <summary>
    ''' Default indexer, so Me(i) and turntable(i) reach it. Tracks are created on first access with
    ''' this element as owner, which is why other methods use Me(i) rather than m_Tracks(i) when a
    ''' track must exist.
    ''' </summary>
    Default Public ReadOnly Property Tracks(ByVal i As Integer) As TurntableTrack
        Get
            ' The range is checked against Tracks_Count, not against the array length.
            If i < 0 OrElse i >= m_Tracks_Count Then Throw New ArgumentException("i")
            ' The array may be Nothing or shorter than Tracks_Count; it is grown here before the
            ' slot is read.
            If m_Tracks Is Nothing OrElse m_Tracks.GetUpperBound(0) < m_Tracks_Count - 1 Then _
                    ReDim Preserve m_Tracks(m_Tracks_Count - 1)
            If m_Tracks(i) Is Nothing Then m_Tracks(i) = New TurntableTrack(Me)
            Return m_Tracks(i)
        End Get
    End Property

    Public ReadOnly Property TrackList() As List(Of TurntableTrack)
        Get
            ' The loop only forces the indexer to create every missing track, so the returned
            ' list, a new copy of the array, holds no Nothing entries.
            For i As Integer = 0 To m_Tracks_Count - 1
                Dim t As TurntableTrack = Me(i)
            Next
            Return New List(Of TurntableTrack)(m_Tracks)
        End Get
    End Property

    ''' <summary>
    ''' Finds a track by reference identity and returns -1 if it isn't one of this element's tracks.
    ''' It reads the array directly, so it creates no missing tracks.
    ''' </summary>
    Public Function Tracks_GetTrackNo(ByVal t As TurntableTrack) As Integer
        For i As Integer = 0 To Me.Tracks_Count - 1
            If m_Tracks(i) Is t Then Return i
        Next
        Return -1
    End Function

    '''<summary>Get list of position numbers, which are selectable in current mode</summary> 
    Public Function GetSelectablePositions() As List(Of Integer)
        ' For a turntable a position is selectable when the track under either end of the bridge
        ' is present. Example: 24 tracks with only track 3 present give positions 3 and 15. For a
        ' transfer table position i needs track 2i or 2i+1.
        Dim lst As New List(Of Integer)
        If Not Me.IsTransferTable Then
            'zwykly obrotnik
            For i As Integer = 0 To Me.m_Tracks_Count - 1
                If Me(i).IsPresent OrElse Me((i + Me.Tracks_Count \ 2) Mod Me.Tracks_Count).IsPresent Then lst.Add(i)
            Next
        Else
            'przesuwnica
            For i As Integer = 0 To Me.m_Tracks_Count \ 2 - 1
                If Me(i * 2).IsPresent OrElse Me(i * 2 + 1).IsPresent Then lst.Add(i)
            Next
        End If
        Return lst
    End Function

    Public Sub Tracks_RecreateBinding()
        ' Clears every exit number first; tracks that no rule below reaches stay at 0, which means
        ' no link to the border.
        Tracks_Clear()

        If IsTransferTable Then
            ' Transfer table: trackHorSpace is how many positions share one border cell when
            ' positions outnumber cells, and trackLeftStart is the step between used cells when
            ' cells outnumber positions.
            Dim trackHorSpace As Integer = 1
            ' Vertical tables number their exits down the side borders, so Height limits them;
            ' horizontal ones use Width.
            If IsVerticalTransfertable Then
                If Me.Tracks_Count \ 2 > Me.Height Then trackHorSpace = Me.Tracks_Count \ 2 \ Me.Height
            ElseIf Me.Tracks_Count \ 2 > Me.Width Then
                trackHorSpace = Me.Tracks_Count \ 2 \ Me.Width
            End If

            Dim trackLeftStart As Integer = 1
            If IsVerticalTransfertable Then
                If Me.Height > Me.Tracks_Count \ 2 Then trackLeftStart = Me.Height \ (Me.Tracks_Count \ 2)
            ElseIf Me.Width > Me.Tracks_Count \ 2 Then
                trackLeftStart = Me.Width \ (Me.Tracks_Count \ 2)
            End If

            Dim TranslacjaExit As Integer = 1
            ' Example, horizontal, 24 tracks, Width 4: 12 positions, spacing 12\4 = 3, starting at
            ' position 1, so positions 1, 4, 7 and 10 (tracks 2-3, 8-9, 14-15, 20-21) get border
            ' cells 1 to 4. With 4 tracks and Width 6 the spacing is 1, the step is 6\2 = 3, and
            ' positions 0 and 1 get cells 1 and 4.
            For i As Integer = trackHorSpace \ 2 To Me.Tracks_Count \ 2 - 1 Step trackHorSpace
                If IsVerticalTransfertable Then
                    ' Stops once the exit number passes the side length; the remaining positions
                    ' get no exit.
                    If TranslacjaExit > Me.Height Then Exit Sub
                Else
                    If TranslacjaExit > Me.Width Then Exit For
                End If
                ' Both tracks of a position share the same border number; the even track leaves on
                ' one side and the odd track on the opposite side.
                Me(i * 2).BorderExitNumber = TranslacjaExit
                Me(i * 2 + 1).BorderExitNumber = TranslacjaExit
                TranslacjaExit += trackLeftStart
            Next

        Else 'obrotnica
            ' Turntable: eight loops spread up to Tracks_Count/8 tracks on each side of the four
            ' axis tracks (Tracks_Count/4 down, 3*Tracks_Count/4 up, 0 right, Tracks_Count/2 left)
            ' over border cells counted outward from the middle of each side. The axis tracks
            ' themselves keep number 0. Track angles grow clockwise on screen, matching the
            ' drawing.
            For i As Integer = 1 To Me.Tracks_Count \ 8
                If i > Me.Width \ 2 Then Exit For
                ' Example, 24 tracks on 4x4: this loop gives tracks 5 and 4 bottom cells 3 and 4,
                ' the next loop gives tracks 7 and 8 bottom cells 2 and 1, and track 6 gets none.
                With Me(Me.Tracks_Count \ 4 - i)
                    .BorderExitSite = Corners.Corner5_Bottom
                    .BorderExitNumber = Me.Width \ 2 + i
                End With
            Next

            For i As Integer = 1 To Me.Tracks_Count \ 8
                If i > Me.Width \ 2 Then Exit For
                With Me(Me.Tracks_Count \ 4 + i)
                    .BorderExitSite = Corners.Corner5_Bottom
                    .BorderExitNumber = Me.Width \ 2 - i + 1
                End With
            Next

            For i As Integer = 1 To Me.Tracks_Count \ 8
                If i > Me.Width \ 2 Then Exit For
                ' Upward tracks: with 24 tracks on 4x4, tracks 17 and 16 get top cells 2 and 1,
                ' and the next loop gives tracks 19 and 20 top cells 3 and 4.
                With Me(Me.Tracks_Count * 3 \ 4 - i)
                    .BorderExitSite = Corners.Corner1_Top
                    .BorderExitNumber = Me.Width \ 2 - i + 1
                End With
            Next

            For i As Integer = 1 To Me.Tracks_Count \ 8
                If i > Me.Width \ 2 Then Exit For
                With Me(Me.Tracks_Count * 3 \ 4 + i)
                    .BorderExitSite = Corners.Corner1_Top
                    .BorderExitNumber = Me.Width \ 2 + i
                End With
            Next


            ' Right side: the guard stops before the number would drop to 0. With 24 tracks on
            ' 4x4, tracks 23 and 22 get right cells 2 and 1, and the next loop gives tracks 1 and
            ' 2 right cells 3 and 4.
            For i As Integer = 1 To Me.Tracks_Count \ 8
                If Me.Height \ 2 - i + 1 <= 0 Then Exit For
                With Me(Me.Tracks_Count - i)
                    .BorderExitSite = Corners.Corner3_Right
                    .BorderExitNumber = Me.Height \ 2 - i + 1
                End With
            Next

            For i As Integer = 1 To Me.Tracks_Count \ 8
                If i > Me.Height \ 2 Then Exit For
                With Me(i)
                    .BorderExitSite = Corners.Corner3_Right
                    .BorderExitNumber = Me.Height \ 2 + i
                End With
            Next


            ' Left side: with 24 tracks on 4x4, tracks 11 and 10 get left cells 3 and 4, and the
            ' next loop gives tracks 13 and 14 left cells 2 and 1.
            For i As Integer = 1 To Me.Tracks_Count \ 8
                If Me.Height \ 2 + i > Me.Height Then Exit For
                With Me(Me.Tracks_Count \ 2 - i)
                    .BorderExitSite = Corners.Corner7_Left
                    .BorderExitNumber = Me.Height \ 2 + i
                End With
            Next

            For i As Integer = 1 To Me.Tracks_Count \ 8
                If Me.Height \ 2 - i + 1 <= 0 Then Exit For
                With Me(Me.Tracks_Count \ 2 + i)
                    .BorderExitSite = Corners.Corner7_Left
                    .BorderExitNumber = Me.Height \ 2 - i + 1
                End With
            Next
        End If
    End Sub

    ''' <summary>
    ''' Only the exit numbers are reset; BorderExitSite keeps its previous value. Going through
    ''' Me(i) also creates any missing track.
    ''' </summary>
    Public Sub Tracks_Clear()
        For i As Integer = 0 To Me.Tracks_Count - 1
            Me(i).BorderExitNumber = 0
        Next
    End Sub

    ''' <summary>
    ''' Registers the element in the engine's turntable list when it is placed on a panel;
    ''' OnBeforeDeleteFromPanel removes it again. Both do nothing without an engine.
    ''' </summary>
    Protected Friend Overrides Sub OnAfterAddToPanel()
        If Engine() IsNot Nothing Then
            Engine.Turntables.Add(Me)
        End If
        MyBase.OnAfterAddToPanel()
    End Sub

    Protected Friend Overrides Sub OnBeforeDeleteFromPanel()
        If Engine() IsNot Nothing Then
            Engine.Turntables.Remove(Me)
        End If
        MyBase.OnBeforeDeleteFromPanel()
    End Sub

    Protected Overrides Function NazwaBazowa() As String
        Return My.Resources.TurnTable_BaseName
    End Function

    ''' <summary>
    ''' Size is changeable; GetMinMaxWidthHeight sets the lower limit.
    ''' </summary>
    Public Overrides Function CanChangeWidthHeight() As Boolean
        Return True
    End Function

    ''' <summary>
    ''' Keeps the base limits for the maximum and raises both minimums to 3 cells.
    ''' </summary>
    Public Overrides Sub GetMinMaxWidthHeight(ByRef minWidth As Integer, ByRef MinHeigh As Integer, ByRef MaxWidth As Integer, ByRef MaxHeight As Integer)
        MyBase.GetMinMaxWidthHeight(minWidth, MinHeigh, MaxWidth, MaxHeight)
        MinHeigh = 3
        minWidth = 3
    End Sub

    ''' <summary>
    ''' Pairs a DriverTypes value with its display text. ToString returns the text, so anything that
    ''' formats the item through ToString shows the name.
    ''' </summary>
    Public Class DriverName
        Private m_Name As String
        Private m_Number As Turntable.DriverTypes
        Public Property Name() As String
            Get
                Return m_Name
            End Get
            Set(ByVal value As String)
                m_Name = value
            End Set
        End Property

        Public Property Number() As Turntable.DriverTypes
            Get
                Return m_Number
            End Get
            Set(ByVal value As Turntable.DriverTypes)
                m_Number = value
            End Set
        End Property

        Public Overrides Function ToString() As String
            Return Name
        End Function

        '''<summary>Constructor</summary>
        Public Sub New(ByVal Number As Turntable.DriverTypes, ByVal Name As String)
            m_Name = Name
            m_Number = Number
        End Sub
    End Class

    Public Class DriverNameList
        Inherits List(Of DriverName)
    End Class


    '''<summary>DriverType: Get possible list of drivers and their numbers</summary>
    Public Function DriverType_GetList() As DriverNameList
        ' Offers the three DriverTypes members in enum order, each with a resource text.
        Dim lst As New DriverNameList()
        lst.Add(New DriverName(DriverTypes.NoDriver, My.Resources.Turntable_DriverName_NoDriver))
        lst.Add(New DriverName(DriverTypes.GeneralDriver, My.Resources.Turntable_DriverName_General))
        lst.Add(New DriverName(DriverTypes.TrainDecoder, My.Resources.Turntable_DriverName_TrainDecoder))
        Return lst
    End Function


    ''' <summary>
    ''' Duration, in seconds, of the Rotating state for one track step; NextOperation arms the timer
    ''' with it. Negative values throw.
    ''' </summary>
    Private m_OneStepTimeSec As Double = 2.0
    Public Property OneStepTimeSec() As Double
        Get
            Return m_OneStepTimeSec
        End Get
        Set(ByVal value As Double)
            If value < 0 Then Throw New ApplicationException("OneStepTimeSec can't be less then 0!")
            If value <> m_OneStepTimeSec Then
                m_OneStepTimeSec = value
                Me.SetDirty()
            End If
        End Set
    End Property


    ''' <summary>
    ''' Minimum pause, in seconds, counted from the end of the last step before the next step may
    ''' start. With 0 the next step starts in the same pass.
    ''' </summary>
    Private m_BetweenStepTimeSec As Double
    Public Property BetweenStepTimeSec() As Double
        Get
            Return m_BetweenStepTimeSec
        End Get
        Set(ByVal value As Double)
            If value < 0 Then Throw New ApplicationException("BetweenStepTimeSec can't be less then 0!")
            If value <> m_BetweenStepTimeSec Then
                m_BetweenStepTimeSec = value
                Me.SetDirty()
            End If
        End Set
    End Property


    ''' <summary>
    ''' When True every step ends with a StopEngine call to the driver; when False the motor is
    ''' stopped only at the step that reaches RequiredPosition.
    ''' </summary>
    Private m_StopBeetweenSteps As Boolean
    Public Property StopBeetweenSteps() As Boolean
        Get
            Return m_StopBeetweenSteps
        End Get
        Set(ByVal value As Boolean)
            If (value <> m_StopBeetweenSteps) Then
                m_StopBeetweenSteps = value
                Me.SetDirty()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Stored as an Integer and persisted as a number, so existing numbers must keep their values.
    ''' </summary>
    Public Enum DriverTypes
        NoDriver = 0
        GeneralDriver = 1
        TrainDecoder = 1000
    End Enum


    ''' <summary>
    ''' Kept as Integer; the property casts to and from DriverTypes, and CallDriver throws for a
    ''' stored value that matches no member.
    ''' </summary>
    Private m_DriverType As Integer
    Public Property DriverType() As DriverTypes
        Get
            Return CType(m_DriverType, DriverTypes)
        End Get
        Set(ByVal value As DriverTypes)
            If CInt(value) <> m_DriverType Then
                m_DriverType = CInt(value)
                Me.SetDirty()
            End If
        End Set
    End Property


    Private m_SystemDCC As SystemBaza
    Public Property SystemDCC() As SystemBaza
        Get
            Return m_SystemDCC
        End Get
        Set(ByVal value As SystemBaza)
            If Me.m_SystemDCC Is Nothing OrElse value Is Nothing OrElse Me.m_SystemDCC IsNot value Then
                Me.m_SystemDCC = value
                Me.SetDirty()
            End If
        End Set
    End Property


    Private m_DccAddress As Integer
    Public Property DccAddress() As Integer
        Get
            Return m_DccAddress
        End Get
        Set(ByVal value As Integer)
            If value <> Me.m_DccAddress Then
                Me.m_DccAddress = value
                Me.SetDirty()
            End If
        End Set
    End Property


    Private m_Train As Train
    ''' <summary>
    ''' Used by the TrainDecoder driver, which throws if it is Nothing. The setter marks the element
    ''' dirty even when the same train is set again.
    ''' </summary>
    Public Property Train() As Train
        Get
            Return m_Train
        End Get
        Set(ByVal value As Train)
            m_Train = value
            Me.SetDirty()
        End Set
    End Property

    ''' <summary>
    ''' Current position index: a track number for a turntable, a track-pair number for a transfer
    ''' table.
    ''' </summary>
    Private m_CurrentPosition As Integer
    Public Property CurrentPosition() As Integer
        Get
            Return m_CurrentPosition
        End Get
        Private Set(ByVal value As Integer)
            ' Private writes go through CurrentPosition_Set without a server context, so they
            ' still clamp, notify and redraw.
            CurrentPosition_Set(value, Nothing)
        End Set
    End Property

    ''' <summary>
    ''' Clamps the value into the range valid for the mode, then on a real change notifies listeners
    ''' through the engine, passing ServerCtx along, and redraws. Example: a transfer table with 24
    ''' tracks turns 15 into 11 and -3 into 0.
    ''' </summary>
    Public Sub CurrentPosition_Set(ByVal value As Integer, ByVal ServerCtx As IRemoteClient.ServerClientCtx)
        If value < 0 Then value = 0
        If IsTransferTable Then
            If value > Tracks_Count \ 2 - 1 Then value = Tracks_Count \ 2 - 1
        Else
            If value > Tracks_Count - 1 Then value = Tracks_Count - 1
        End If
        If m_CurrentPosition <> value Then
            m_CurrentPosition = value
            If Me.Engine IsNot Nothing Then
                Me.Engine.SRCPSever_SendToInfos(New IRemoteClient.ClientToServerMessage(IRemoteClient.ClientToServerMessage.Operations.Turntable, Me, value, RequiredPosition, Nothing), ServerCtx)
            End If
            Me.Redraw()
        End If
    End Sub

    ''' <summary>
    ''' Besides DoOperation it is written directly by the Tracks_Count setter, state loading and the
    ''' error paths, which bypass the range checks and do not move anything.
    ''' </summary>
    Friend m_RequiredPosition As Integer 'pozycja, na ktora obrotnica powinna przejechac
    Public Property RequiredPosition() As Integer
        Get
            Return m_RequiredPosition
        End Get
        Set(ByVal value As Integer)
            ' Assigning starts a movement rather than only storing the value: DoOperation checks
            ' the range, may refuse when reserved, and drives the table there.
            DoOperation(Turntable.Operations_UI.GotoNTrack, value, Nothing, Nothing, Nothing)
        End Set
    End Property

#End Region

#Region "Comm DCC"
    ''' <summary>
    ''' Commands NextOperation passes to the selected driver entry. For StartEngine the parameter is
    ''' the direction: nonzero selects ForwardDirection, which NextOperation uses for increasing
    ''' position numbers.
    ''' </summary>
    Public Enum DriverOperations
        StartEngine
        StopEngine
        CanDoIndexing
    End Enum

    ''' <summary>
    ''' Values of a bind's BindType. RequiredPosition to RequiredPosition_Last is a range: bind type
    ''' 100 + n pulses for target position n, so positions above 199 can't be signalled.
    ''' </summary>
    Public Enum BindTypes
        RunMotor = 1
        BackwardDirection = 10      'ride in backward direction
        ForwardDirection = 11       'ride in forward direction
        Turn180 = 20                'turn 180 degrees
        RequiredPosition = 100      'BindNumber: index of track
        RequiredPosition_Last = 299
    End Enum

#End Region

#Region "Travel on wires"
#End Region

#Region "State"

#End Region

#Region "State_Save/Load"
    Public Sub SaveToXML_State(ByVal x As Xml.XmlWriter)
        ' Runtime state only: the element name and the current position. RequiredPosition isn't
        ' written and comes back equal to the position.
        x.WriteStartElement("TurnTable")
        x.WriteAttributeString("Name", Me.Name)
        x.WriteAttributeString("Position", CStr(CurrentPosition))
        x.WriteEndElement()
    End Sub
    Public Sub LoadFromXML_State(ByVal x As Xml.XmlReader)
        ' MoveToContent skips whitespace and declarations; the reader must then stand on a
        ' TurnTable element.
        If x.MoveToContent() <> XmlNodeType.Element Then Throw New Xml.XmlException("Xml_InvalidNodeType")
        If x.Name <> "TurnTable" Then Throw New Xml.XmlException("Xml_ElementNotFound")
        Dim Pos As Integer = CInt(x.GetAttribute("Position"))
        ' RequiredPosition is set first so that the notification sent by the position setter
        ' already carries equal current and required positions, and no target outline is drawn.
        m_RequiredPosition = Pos
        CurrentPosition = Pos
    End Sub
#End Region



    ''' <summary>
    ''' Starts as a 24-track turntable on a 4x4 area with exits assigned; every other setting keeps
    ''' its field initializer.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        m_Tracks_Count = 24
        ReDim m_Tracks(m_Tracks_Count - 1)
        m_Width = 4
        m_Height = 4
        Tracks_RecreateBinding()
    End Sub

#Region "Serialize_Deserialize"
    ''' <summary>
    ''' Rebuilds the element from binary serialization. Fields added later are read only when the
    ''' stored version is high enough, so older streams leave them at their field initial values:
    ''' Train from version 2, StopBeetweenSteps from 3, KeepTurnDirection from 4. CurrentPosition
    ''' isn't stored and starts at 0.
    ''' </summary>
    Protected Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
        MyBase.New(info, context)

        Dim Wersja As Integer = info.GetInt32("Wersja2")
        m_IsTransferTable = info.GetBoolean("IsTransferTable")
        m_IsVerticalTransfertable = (info.GetInt32("VerticalOrientation") <> 0)

        m_Tracks_Count = info.GetInt32("Tracks_Count")
        ' Tracks are read back in index order under the same Track_i keys GetObjectData writes;
        ' the exit binding is not recomputed here.
        ReDim m_Tracks(m_Tracks_Count - 1)
        For i As Integer = 0 To m_Tracks_Count - 1
            m_Tracks(i) = DirectCast(info.GetValue("Track_" & CStr(i), GetType(TurntableTrack)), TurntableTrack)
        Next
        m_OneStepTimeSec = info.GetDouble("OneStepTimeSec")
        m_BetweenStepTimeSec = info.GetDouble("BetweenStepTimeSec")


        m_DriverType = info.GetInt32("ControlType")
        m_SystemDCC = DirectCast(info.GetValue("SystemDCC", GetType(SystemBaza)), SystemBaza)
        m_DccAddress = info.GetInt32("Address")
        If Wersja >= 2 Then
            m_Train = DirectCast(info.GetValue("Train", GetType(Train)), Train)
        End If
        If Wersja >= 3 Then
            m_StopBeetweenSteps = info.GetBoolean("StopBeetweenSteps")
        End If

        If Wersja >= 4 Then
            m_KeepTurnDirection = info.GetBoolean("KeepTurnDirection")
        End If
    End Sub

    ''' <summary>
    ''' Writes the keys the reading constructor expects. Every field that newer versions added is
    ''' written unconditionally, and the version stored under Wersja2 is 5.
    ''' </summary>
    Public Overrides Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext)
        MyBase.GetObjectData(info, context)

        info.AddValue("IsTransferTable", m_IsTransferTable)
        info.AddValue("VerticalOrientation", m_IsVerticalTransfertable)

        info.AddValue("Tracks_Count", m_Tracks_Count)
        For i As Integer = 0 To m_Tracks_Count - 1
            ' Goes through the indexer so that tracks never accessed are created and stored
            ' instead of Nothing.
            info.AddValue("Track_" & CStr(i), Me(i), GetType(TurntableTrack))
        Next
        info.AddValue("OneStepTimeSec", m_OneStepTimeSec)
        info.AddValue("BetweenStepTimeSec", m_BetweenStepTimeSec)

        info.AddValue("ControlType", m_DriverType)
        info.AddValue("SystemDCC", Me.m_SystemDCC, GetType(SystemBaza))
        info.AddValue("Address", Me.m_DccAddress)
        info.AddValue("Train", Me.m_Train, GetType(Train))

        info.AddValue("StopBeetweenSteps", m_StopBeetweenSteps)

        info.AddValue("KeepTurnDirection", m_KeepTurnDirection)

        info.AddValue("Wersja2", 5)
    End Sub

    Public Overrides Sub SaveToXML(x As System.Xml.XmlWriter)
        ' Writes a Turntable element with the base attributes first. The mode flags appear only
        ' when true, the vertical flag only for a transfer table, then one child element per
        ' track. All attributes must come before the track children, because XmlWriter can't add
        ' attributes once child content has started.
        x.WriteStartElement("Turntable")
        SaveToXML_CellBase(x)

        x.WriteAttributeString("Version3", XmlConvert.ToString(5))
        If Me.IsTransferTable = True Then x.WriteAttributeString("IsTransferTable", XmlConvert.ToString(Me.IsTransferTable))
        If Me.IsTransferTable = True AndAlso Me.IsVerticalTransfertable = True Then
            x.WriteAttributeString("IsVerticalTransfertable", XmlConvert.ToString(Me.IsVerticalTransfertable))
        End If
        x.WriteAttributeString("Tracks_Count", XmlConvert.ToString(m_Tracks_Count))
        x.WriteAttributeString("OneStepTimeSec", XmlConvert.ToString(Me.OneStepTimeSec))
        x.WriteAttributeString("BetweenStepTimeSec", XmlConvert.ToString(Me.BetweenStepTimeSec))

        x.WriteAttributeString("DriverType", XmlConvert.ToString(CInt(Me.DriverType)))
        x.WriteAttributeString("DccAddress", XmlConvert.ToString(Me.DccAddress))

        x.WriteAttributeString("StopBeetweenSteps", XmlConvert.ToString(Me.StopBeetweenSteps))
        x.WriteAttributeString("KeepTurnDirection", XmlConvert.ToString(Me.KeepTurnDirection))

        For i As Integer = 0 To m_Tracks_Count - 1
            Me(i).SaveToXML(x)
        Next
        x.WriteEndElement()
    End Sub
#End Region

    Public Overrides Function Clone() As CellBase
        ' Builds a fresh element and copies size, mode, track count, each track and the timing
        ' settings.
        Dim ob As New Turntable()

        ' Width, Height and the vertical flag go into the fields first, so the IsTransferTable and
        ' Tracks_Count setters, which rebuild the binding, already work with the final geometry;
        ' the per-track copy follows.
        ob.m_Width = Me.m_Width
        ob.m_Height = Me.m_Height
        ob.m_IsVerticalTransfertable = Me.m_IsVerticalTransfertable
        ob.IsTransferTable = Me.IsTransferTable
        ob.Tracks_Count = Me.Tracks_Count
        For i As Integer = 0 To Me.Tracks_Count - 1
            Me(i).CopyTo(ob(i))
        Next
        ob.m_OneStepTimeSec = Me.m_OneStepTimeSec
        ob.m_BetweenStepTimeSec = Me.m_BetweenStepTimeSec

        ob.m_KeepTurnDirection = Me.m_KeepTurnDirection

        Return ob
    End Function

#Region "Get Neightbour cells"
    ''' <summary>
    ''' Converts a track corner into the border cell it leaves through and the side it leaves by.
    ''' Example: element at X 10, Y 20, 4x4, track with exit Corner5_Bottom number 4 gives cell (13,
    ''' 23). An absent track, a number of 0 or a cell outside the element returns False.
    ''' </summary>
    Protected Overrides Function GetNeighbourCell_Out_to_XYCorner(ByVal kierunek As Corners, ByRef OutX As Integer, ByRef OutY As Integer, ByRef OutCorner As Corners) As Boolean
        ' Corners from Turntable_TrackNo upward stand for tracks by zero-based index. Any other corner
        ' falls outside 0..Tracks_Count-1 and is refused.
        Dim i As Integer = kierunek - (Corners.Turntable_TrackNo)
        If i < 0 OrElse i >= Me.Tracks_Count Then Return False
        Dim t As TurntableTrack = Me(i)
        If t.IsPresent = False Then Return False
        OutCorner = t.BorderExitSite
        Dim number As Integer = t.BorderExitNumber
        OutX = X
        OutY = Y
        If OutCorner = Corners.Corner1_Top Then
            OutX += number - 1
        ElseIf OutCorner = Corners.Corner5_Bottom Then
            OutX += number - 1
            OutY += Height - 1
        ElseIf OutCorner = Corners.Corner7_Left Then
            OutY += number - 1
        ElseIf OutCorner = Corners.Corner3_Right Then
            OutX += Width - 1
            OutY += number - 1
        Else
            Return False
        End If
        If OutX < X OrElse OutX >= X + Width Then Return False
        If OutY < Y OrElse OutY >= Y + Height Then Return False
        Return True
    End Function

    ''' <summary>
    ''' Reverse lookup: from a border cell and side it computes the one-based border number and
    ''' returns the corner of the first present track leaving there. Example: element at X 10, Y 20,
    ''' 4x4, cell (12, 23) on Corner5_Bottom gives number 3. A cell not on that side of the element
    ''' returns False.
    ''' </summary>
    Protected Overrides Function GetNeighbourCell_InXYCorner_to_Corner(ByVal X As Integer, ByVal Y As Integer, ByVal Corner As Corners, ByRef InCorner As Corners) As Boolean
        Dim ExitSite As Corners = Corner

        Dim ExitNumber As Integer
        If Corner = Corners.Corner1_Top Then
            If Y <> Me.Y Then Return False
            ExitNumber = X - Me.X + 1
        ElseIf Corner = Corners.Corner5_Bottom Then
            If Y <> Me.Y + Me.Height - 1 Then Return False
            ExitNumber = X - Me.X + 1
        ElseIf Corner = Corners.Corner7_Left Then
            If X <> Me.X Then Return False
            ExitNumber = Y - Me.Y + 1
        ElseIf Corner = Corners.Corner3_Right Then
            If X <> Me.X + Me.Width - 1 Then Return False
            ExitNumber = Y - Me.Y + 1
        Else
            Return False
        End If

        For Each t As TurntableTrack In Me.TrackList
            If t.IsPresent AndAlso t.BorderExitSite = ExitSite AndAlso t.BorderExitNumber = ExitNumber Then
                ' This equals Turntable_TrackNo + index only when Number is the one-based index.
                InCorner = CType(CInt(Corners.Turntable_TrackNo) + t.Number - 1, Corners)
                Return True
            End If
        Next
        Return False
    End Function

    ''' <summary>
    ''' True when the corner maps to an existing track index whose track is present; the bridge
    ''' position isn't considered.
    ''' </summary>
    Public Overrides Function Chodzenie_CzyJestWejscie(ByVal KierunekZ As Corners) As Boolean
        Dim i As Integer = KierunekZ - Corners.Turntable_TrackNo
        If i < 0 OrElse i >= Me.Tracks_Count Then Return False
        Return Me(i).IsPresent
    End Function

    ''' <summary>
    ''' Corner of the track under the given bridge end at the current position. Example: a turntable
    ''' with 24 tracks at position 3 gives track 15 for LeftBottomEnd and track 3 for the other end;
    ''' a transfer table at position 3 gives track 6 or 7.
    ''' </summary>
    Friend Function CurrentCorner(ByVal exitDirection As Block.BlockEnds) As Corners
        If IsTransferTable Then
            If exitDirection = Block.BlockEnds.LeftBottomEnd Then
                Return CType(CInt(Corners.Turntable_TrackNo) + Me.CurrentPosition * 2, Corners)
            Else
                Return CType(CInt(Corners.Turntable_TrackNo) + Me.CurrentPosition * 2 + 1, Corners)
            End If
        Else
            If exitDirection = Block.BlockEnds.LeftBottomEnd Then
                Return CType(CInt(Corners.Turntable_TrackNo) + (Me.CurrentPosition + Tracks_Count \ 2) Mod Me.Tracks_Count, Corners)
            Else
                Return CType(CInt(Corners.Turntable_TrackNo) + Me.CurrentPosition, Corners)
            End If
        End If
    End Function
    ''' <summary>
    ''' Inverse of CurrentCorner: True when the corner's track lies under either bridge end now,
    ''' with koniec set to that end. Tracks not aligned with the bridge return False and leave
    ''' koniec unchanged.
    ''' </summary>
    Friend Function isBlockEnd(ByVal ZKierunku As Corners, ByRef koniec As Block.BlockEnds) As Boolean
        Dim i As Integer = ZKierunku - Corners.Turntable_TrackNo
        If i < 0 OrElse i >= Me.Tracks_Count Then Return False
        If IsTransferTable Then
            If Me.CurrentPosition * 2 = i Then
                koniec = Block.BlockEnds.LeftBottomEnd
                Return True
            ElseIf Me.CurrentPosition * 2 + 1 = i Then
                koniec = Block.BlockEnds.RightTopEnd
                Return True
            End If
        Else
            If Me.CurrentPosition = i Then
                koniec = Block.BlockEnds.RightTopEnd
                Return True
            ElseIf (Me.CurrentPosition + Tracks_Count \ 2) Mod Me.Tracks_Count = i Then
                koniec = Block.BlockEnds.LeftBottomEnd
                Return True
            End If
        End If
        Return False
    End Function

    ''' <summary>
    ''' One entry per present track: its corner and which block ends the bridge can show there.
    ''' </summary>
    Friend Class CornerInfo
        Public Corner As Corners
        Public CanBe_LeftBottomEnd As Boolean
        Public CanBe_RightBottomEnd As Boolean
    End Class
    '''<summary>Zwroc liste kierunkow i mozliwych koncow bloku dla kazdego kierunku</summary>
    Friend Function GetAllCorners() As List(Of CornerInfo)
        ' On a transfer table even tracks can only be the LeftBottomEnd side and odd tracks set
        ' CanBe_RightBottomEnd. On a turntable every present track can come under either end,
        ' because the bridge can turn round.
        Dim lst As New List(Of CornerInfo)
        If IsTransferTable Then
            For i As Integer = 0 To Tracks_Count - 1 Step 2
                If Me(i).IsPresent Then lst.Add(New CornerInfo() With {.Corner = CType(CInt(Corners.Turntable_TrackNo) + i, Corners), .CanBe_LeftBottomEnd = True})
                If Me(i + 1).IsPresent Then lst.Add(New CornerInfo() With {.Corner = CType(CInt(Corners.Turntable_TrackNo) + i + 1, Corners), .CanBe_RightBottomEnd = True})
            Next
        Else
            For i As Integer = 0 To Tracks_Count - 1
                If Me(i).IsPresent Then lst.Add(New CornerInfo() With {.Corner = CType(CInt(Corners.Turntable_TrackNo) + i, Corners), .CanBe_LeftBottomEnd = True, .CanBe_RightBottomEnd = True})
            Next
        End If
        Return lst
    End Function

    ''' <summary>
    ''' From an entry track the only exit is the track at the other end of the bridge: the partner
    ''' track for a transfer table, the opposite track for a turntable. Example: entry track 5 leads
    ''' to track 4 on a transfer table and, with 24 tracks, to track 17 on a turntable. With
    ''' TylkoDostepna set the exit is listed only while CanChangeState, with errors ignored, answers
    ''' Yes.
    ''' </summary>
    Public Overrides Function Chodzenie_ZWejDoWieluWyjsc(ByVal KierunekZ As Corners, ByRef ElementWyjscia As CellBase, ByRef KierunkiDo() As CellBase.Chodzenie_ZWejDoWieluWyjsc_Kierunki, ByVal TylkoDostepna As Boolean) As Boolean
        Dim i As Integer = KierunekZ - Corners.Turntable_TrackNo
        Dim lst As New List(Of CellBase.Chodzenie_ZWejDoWieluWyjsc_Kierunki)
        If IsTransferTable = True Then
            ' Even entry index: the partner is the next track; odd: the previous one.
            If (i And 1) = 0 Then
                If Me(i + 1).IsPresent AndAlso (Not TylkoDostepna OrElse CanChangeState(True, 0, Nothing) = CanChangeState_Answer.Yes) Then lst.Add(New CellBase.Chodzenie_ZWejDoWieluWyjsc_Kierunki() With {.KierunekDo = CType(CInt(Corners.Turntable_TrackNo) + i + 1, Corners), .Preferencja = 0})
            Else
                If Me(i - 1).IsPresent AndAlso (Not TylkoDostepna OrElse CanChangeState(True, 0, Nothing) = CanChangeState_Answer.Yes) Then lst.Add(New CellBase.Chodzenie_ZWejDoWieluWyjsc_Kierunki() With {.KierunekDo = CType(CInt(Corners.Turntable_TrackNo) + i - 1, Corners), .Preferencja = 0})
            End If
        Else
            'obrotnica
            i = (i + Tracks_Count \ 2) Mod Me.Tracks_Count
            If Me(i).IsPresent Then
                If (Not TylkoDostepna OrElse CanChangeState(True, 0, Nothing) = CanChangeState_Answer.Yes) Then lst.Add(New CellBase.Chodzenie_ZWejDoWieluWyjsc_Kierunki() With {.KierunekDo = CType(CInt(Corners.Turntable_TrackNo) + i, Corners), .Preferencja = 0})
            End If
        End If
        ' The out parameters are assigned only when an exit was found.
        If lst.Count > 0 Then
            KierunkiDo = lst.ToArray()
            ElementWyjscia = Me
            Return True
        Else
            Return False
        End If
    End Function
#End Region

#Region "ChangeState"
    ''' <summary>
    ''' Shorter of the two circular distances between a and b; both are non-negative. Example with
    ''' 24 tracks: a 2, b 20 gives 18 one way and 6 the other, so 6. On a tie the b-to-a distance is
    ''' returned.
    ''' </summary>
    Private Function calcshortdistance(ByVal a As Integer, ByVal b As Integer) As Integer
        Dim ab As Integer = calcdistance(a, b)
        Dim ba As Integer = calcdistance(b, a)
        If Math.Abs(ab) < Math.Abs(ba) Then
            Return ab
        Else
            Return ba
        End If
    End Function

    ''' <summary>
    ''' Checked in order: an error warning blocks unless IgnorujBlad is set, any state but Idle asks
    ''' the caller to wait, and otherwise the reservation decides.
    ''' </summary>
    Public Overrides Function CanChangeState(ByVal IgnorujBlad As Boolean, ByVal NrZwrotnicy As Integer, ByVal ReservedByRoute As Route) As CellBase.CanChangeState_Answer
        If Engine() IsNot Nothing Then Engine.CheckMainThread()

        If IgnorujBlad = False AndAlso Me.WarningShow = WarningTypes.JestBlad Then Return CanChangeState_Answer.CanNot_Error

        If m_State <> States.Idle Then Return CanChangeState_Answer.CanNot_Wait

        Return Me.CanChangeState_UI(ReservedByRoute)
    End Function

    ''' <summary>
    ''' Skips the error and busy checks, so DoOperation can change the target while a movement is
    ''' running.
    ''' </summary>
    Public Function CanChangeState_UI(ByVal ReservedByRoute As Route) As CellBase.CanChangeState_Answer
        If Me.Engine IsNot Nothing Then Me.Engine.CheckMainThread()

        ' The reservation of the whole table is read from subelement 0 and from the route holding it.
        If Me.Reservation_Status(0) <> Reservation_Statuses.Wolny Then
            ' A reservation blocks the change unless it is held through the same route the caller
            ' passes.
            If Me.Reservation_ByRoute(0) Is Nothing OrElse Me.Reservation_ByRoute(0).Route IsNot ReservedByRoute Then Return CanChangeState_Answer.CanNot
        End If
        Return CanChangeState_Answer.Yes
    End Function
#End Region

    ''' <summary>
    ''' Outside edit mode the control buttons fade in on the first move over the element; m_IsAnimOn
    ''' stops the animation from restarting on every further move until the mouse leaves.
    ''' </summary>
    Public Overrides Sub OnMouseMove(ByVal PositionDX As Integer, ByVal PositionDY As Integer)
        MyBase.OnMouseMove(PositionDX, PositionDY)
        If Me.Sheet.Engine.EditMode OrElse m_IsAnimOn Then Exit Sub
        m_IsAnimOn = True
        Me.Anim_Start(True, -1, True)
    End Sub

    ''' <summary>
    ''' The flag is cleared before fading out, so the next entry starts the animation again.
    ''' </summary>
    Public Overrides Sub OnMouseLeave()
        m_IsAnimOn = False
        MyBase.OnMouseLeave()
        Me.Anim_GoDownAll()
    End Sub

    Private m_IsAnimOn As Boolean

    ''' <summary>
    ''' Click handling in pixel offsets from the element's top-left corner. Cell-sized corner
    ''' squares act as buttons: for a turntable or horizontal transfer table top-left gives
    ''' StartLeftUpTurn, top-right StartRightDownTurn and bottom-right Turn180; a vertical transfer
    ''' table uses top-right, bottom-right and top-left for the same three. Bottom-left gives
    ''' StopTurn in every mode. Elsewhere, with a Block, the click selects one bridge end.
    ''' </summary>
    Public Overrides Function ChangeStateFromUI(ByVal dblclick As Boolean, ByVal PositionDX As Integer, ByVal PositionDY As Integer, ByVal callback As EndOfJobCallback) As Boolean
        Dim CellSize As Integer = Me.Sheet.CellSizeInPixels
        Dim sWidth As Integer = Me.Width * CellSize, sHeight As Integer = Me.Height * CellSize
        If Me.IsTransferTable = False OrElse Me.IsVerticalTransfertable = False Then
            If PositionDX < CellSize AndAlso PositionDY < CellSize Then
                Me.DoOperation(Operations_UI.StartLeftUpTurn, 0, Nothing, Nothing, Nothing)
                Return True
            ElseIf PositionDX > sWidth - CellSize AndAlso PositionDY < CellSize Then
                Me.DoOperation(Operations_UI.StartRightDownTurn, 0, Nothing, Nothing, Nothing)
                Return True
            ElseIf PositionDX > sWidth - CellSize AndAlso PositionDY > sHeight - CellSize Then
                Me.DoOperation(Operations_UI.Turn180, 0, Nothing, Nothing, Nothing)
                Return True
            End If
        Else
            If PositionDX > sWidth - CellSize AndAlso PositionDY < CellSize Then
                Me.DoOperation(Operations_UI.StartLeftUpTurn, 0, Nothing, Nothing, Nothing)
                Return True
            ElseIf PositionDX > sWidth - CellSize AndAlso PositionDY > sHeight - CellSize Then
                Me.DoOperation(Operations_UI.StartRightDownTurn, 0, Nothing, Nothing, Nothing)
                Return True
            ElseIf PositionDX < CellSize AndAlso PositionDY < CellSize Then
                Me.DoOperation(Operations_UI.Turn180, 0, Nothing, Nothing, Nothing)
                Return True
            End If
        End If
        If PositionDX < CellSize AndAlso PositionDY > sHeight - CellSize Then
            Me.DoOperation(Operations_UI.StopTurn, 0, Nothing, Nothing, Nothing)
            Return True
        End If

        If Me.Block IsNot Nothing Then
            Dim corner As Corners = Corners.aaNon
            Dim end_ As Block.BlockEnds
            Dim ok As Boolean = False
            If IsTransferTable Then
                If IsVerticalTransfertable Then
                    ' Vertical transfer table: the left half is the even track at LeftBottomEnd,
                    ' the right half the odd track at RightTopEnd. The horizontal one splits by
                    ' top (odd track, RightTopEnd) and bottom (even track, LeftBottomEnd).
                    If PositionDX < sWidth \ 2 Then
                        corner = CType(CInt(Corners.Turntable_TrackNo) + Me.CurrentPosition * 2, Corners)
                        end_ = Block.BlockEnds.LeftBottomEnd
                        ok = True
                    Else
                        corner = CType(CInt(Corners.Turntable_TrackNo) + Me.CurrentPosition * 2 + 1, Corners)
                        end_ = Block.BlockEnds.RightTopEnd
                        ok = True
                    End If
                Else
                    If PositionDY < sHeight \ 2 Then
                        corner = CType(CInt(Corners.Turntable_TrackNo) + Me.CurrentPosition * 2 + 1, Corners)
                        end_ = Block.BlockEnds.RightTopEnd
                        ok = True
                    Else
                        corner = CType(CInt(Corners.Turntable_TrackNo) + Me.CurrentPosition * 2, Corners)
                        end_ = Block.BlockEnds.LeftBottomEnd
                        ok = True
                    End If
                End If
            Else
                ' Turntable: the click point is rotated back by the bridge angle around the centre
                ' so the bridge lies horizontally; the left half then means LeftBottomEnd over the
                ' opposite track, the right half RightTopEnd over the current track.
                Dim pts(0) As Drawing.Point
                pts(0) = New Drawing.Point(PositionDX, PositionDY)
                Dim mat As New System.Drawing.Drawing2D.Matrix()
                mat.RotateAt(CSng(-360 / Me.Tracks_Count * Me.CurrentPosition), New Drawing.PointF(CSng(sWidth / 2), CSng(sHeight / 2)))
                mat.TransformPoints(pts)

                If pts(0).X < sWidth \ 2 Then
                    corner = CType(CInt(Corners.Turntable_TrackNo) + Me.CurrentPosition + Me.Tracks_Count \ 2, Corners)
                    end_ = Block.BlockEnds.LeftBottomEnd
                    ' Wraps the opposite track back into range. Example with 24 tracks at position
                    ' 15: 15 + 12 = 27 becomes track 3.
                    If CInt(corner) >= CInt(Corners.Turntable_TrackNo) + Me.Tracks_Count Then corner = CType(CInt(corner) - Me.Tracks_Count, Corners)
                    ok = True
                Else
                    corner = CType(CInt(Corners.Turntable_TrackNo) + Me.CurrentPosition, Corners)
                    end_ = Block.BlockEnds.RightTopEnd
                    ok = True
                End If
            End If
            If ok Then Return Me.Block.ChangeStateFromUI_Direct(Me, corner, end_, dblclick)
        End If


        ' Reached only when no button was hit and the element has no Block.
        Return MyBase.ChangeStateFromUI(dblclick, PositionDX, PositionDY, callback)
    End Function

#Region "Routes"
    ''' <summary>
    ''' Turns a route node into a GotoNTrack target. The node names the track through exactly one of
    ''' EnterCorner or LeaveCorner; a LeaveCorner alone means the train leaves over that track,
    ''' which may need a change of running direction. A transfer table uses half the track index; a
    ''' turntable chooses which bridge end should sit on the track.
    ''' </summary>
    Public Sub Routes_SetRoute(ByVal PrzebElem As RouteNode, ByVal callback As EndOfJobCallback)
        If PrzebElem.Cell IsNot Me Then Throw New ArgumentException("Internal error: This turntable isn't an item from RouteNode!") 'shouldn't happended
        Dim corner As Corners

        Dim DirectionChange As Boolean = False

        corner = PrzebElem.EnterCorner
        If corner = Corners.aaNon Then
            corner = PrzebElem.LeaveCorner
            DirectionChange = True
        ElseIf PrzebElem.LeaveCorner <> Corners.aaNon Then
            Throw New ApplicationException("Turntable: przebieg ma ustawione i EnterCorner, i LeaveCorner")
        End If
        Dim nr As Integer = corner - (Corners.Turntable_TrackNo)
        If nr < 0 OrElse nr >= Me.Tracks_Count Then Throw New ApplicationException("Intenal error: Wrong TrackNo in RouteNode: " & CStr(CInt(PrzebElem.EnterCorner)))

        If IsTransferTable Then
            nr = nr \ 2
        Else
            ' No train on the bridge: either end may face the track, so the nearer orientation
            ' wins. Example with 24 tracks at position 2 and track 13: the opposite position 1 is
            ' 1 step away against 11 for position 13, so position 1 is used.
            If Me.Block.CurrentTrain Is Nothing Then
                Dim nr2 As Integer = (nr + Me.Tracks_Count \ 2) Mod Tracks_Count
                If Math.Abs(calcshortdistance(nr2, CurrentPosition)) < Math.Abs(calcshortdistance(nr, CurrentPosition)) Then nr = nr2
            Else
                'jest pociag, ktory jedzie po obrotnicy - czy trzeba zrobic zmiane kierunku?
                If DirectionChange Then

                    'PrzebElem nie zawiera informacji, kierunku wyjechania z komorki - trzeba to rozstrzygnac
                    Select Case Me(nr).ExitMode
                        ' Forwards makes the running direction equal to the engine direction;
                        ' Backwards, below, makes them differ.
                        Case TurntableTrack.ExitModes.Forwards
                            If Me.Block.CurrentEngineDirection <> Me.Block.CurrentTrainRunningDirection Then
                                ' 1 minus the value flips the running direction to the other block
                                ' end.
                                Me.Block.CurrentTrainRunningDirection = CType(1 - CInt(Me.Block.CurrentTrainRunningDirection), Block.BlockEnds)
                            End If
                        Case TurntableTrack.ExitModes.Backwards
                            If Me.Block.CurrentEngineDirection = Me.Block.CurrentTrainRunningDirection Then
                                Me.Block.CurrentTrainRunningDirection = CType(1 - CInt(Me.Block.CurrentTrainRunningDirection), Block.BlockEnds)
                            End If
                        ' Shortest: after this, the train runs toward LeftBottomEnd exactly when
                        ' the orientation with the track under LeftBottomEnd (position nr2) is the
                        ' shorter turn, so the bridge takes the nearer way round.
                        Case TurntableTrack.ExitModes.Shortest
                            Dim nr2 As Integer = (nr + Me.Tracks_Count \ 2) Mod Tracks_Count
                            Dim Trasa1 As Integer = calcshortdistance(nr2, CurrentPosition)
                            Dim Trasa2 As Integer = calcshortdistance(nr, CurrentPosition)
                            If (Math.Abs(Trasa1) < Math.Abs(Trasa2)) Xor (Me.Block.CurrentTrainRunningDirection = WelraTix.Block.BlockEnds.LeftBottomEnd) Then
                                Me.Block.CurrentTrainRunningDirection = CType(1 - CInt(Me.Block.CurrentTrainRunningDirection), Block.BlockEnds)
                            End If
                    End Select
                End If

                ' The track must sit under the end the train runs toward: position nr puts it
                ' under RightTopEnd, the opposite position puts it under LeftBottomEnd.
                If Me.Block.CurrentTrainRunningDirection = WelraTix.Block.BlockEnds.LeftBottomEnd Then
                    nr = (nr + Me.Tracks_Count \ 2) Mod Me.Tracks_Count
                End If
            End If
        End If

        ' The route is passed so CanChangeState_UI accepts a reservation held by that same route.
        DoOperation(Operations_UI.GotoNTrack, nr, PrzebElem.Route, callback, Nothing)
    End Sub

#End Region


#Region "Drawing"

    ''' <summary>
    ''' Requests DoOperation accepts; only GotoNTrack uses its parameter.
    ''' </summary>
    Public Enum Operations_UI
        StartLeftUpTurn
        StartRightDownTurn
        StopTurn
        Turn180
        GotoNTrack
    End Enum

    ''' <summary>
    ''' Draws the hover buttons at the spots ChangeStateFromUI tests. itm.Type -1 draws every
    ''' button, otherwise only the one with that number: 2 StopTurn at bottom-left, 0
    ''' StartLeftUpTurn, 1 StartRightDownTurn, 3 Turn180, placed per layout.
    ''' </summary>
    Protected Overrides Sub Anim_DrawOne(ByVal itm As Anim_Info, ByVal par As Sheet_DrawParam, ByVal wnetrze As System.Drawing.Rectangle)
        Dim CellSize As Integer = Me.Sheet.CellSizeInPixels

        ' Alpha is twice the animation percent, so both gradient colours fade together.
        Dim a As Integer = itm.Percent * 2
        Dim color1 As Color = Color.FromArgb(a, 0, 0, 0)
        Dim color2 As Color = Color.FromArgb(a, 200, 200, 200)

        'Przycisk STOP
        If itm.Type = -1 OrElse itm.Type = 2 Then
            Dim rectStop As New Rectangle(wnetrze.Left + CellSize \ 4, wnetrze.Bottom - CellSize + CellSize \ 4, CellSize \ 2, CellSize \ 2)
            Dim br As Brush = New Drawing2D.LinearGradientBrush(rectStop, color1, color2, Drawing2D.LinearGradientMode.ForwardDiagonal)
            par.g.FillRectangle(br, rectStop)
        End If

        If Me.IsTransferTable = False OrElse Me.IsVerticalTransfertable = False Then
            'Przycisk RIGHT.DOWN
            If itm.Type = -1 OrElse itm.Type = 0 Then
                Dim rectRD As New Rectangle(wnetrze.Left, wnetrze.Top, CellSize, CellSize)
                Dim brRD As Brush = New Drawing2D.LinearGradientBrush(rectRD, color1, color2, Drawing2D.LinearGradientMode.ForwardDiagonal)
                Dim pts2(6) As Drawing.Point
                pts2(0) = New Drawing.Point(wnetrze.Left, wnetrze.Top + CellSize \ 2)
                pts2(1) = New Drawing.Point(wnetrze.Left + CellSize \ 2, wnetrze.Top)
                pts2(2) = New Drawing.Point(wnetrze.Left + CellSize \ 2, wnetrze.Top + CellSize \ 4)
                pts2(3) = New Drawing.Point(wnetrze.Left + CellSize, wnetrze.Top + CellSize \ 4)
                pts2(4) = New Drawing.Point(wnetrze.Left + CellSize, wnetrze.Top + CellSize * 3 \ 4)
                pts2(5) = New Drawing.Point(wnetrze.Left + CellSize \ 2, wnetrze.Top + CellSize * 3 \ 4)
                pts2(6) = New Drawing.Point(wnetrze.Left + CellSize \ 2, wnetrze.Top + CellSize)
                par.g.FillPolygon(brRD, pts2)
            End If

            'Przycisk LEFT.UP
            If itm.Type = -1 OrElse itm.Type = 1 Then
                Dim rectLU As New Rectangle(wnetrze.Right - CellSize, wnetrze.Top, CellSize, CellSize)
                Dim brRD As Brush = New Drawing2D.LinearGradientBrush(rectLU, color1, color2, Drawing2D.LinearGradientMode.ForwardDiagonal)
                Dim pts2(6) As Drawing.Point
                pts2(0) = New Drawing.Point(wnetrze.Right, wnetrze.Top + CellSize \ 2)
                pts2(1) = New Drawing.Point(wnetrze.Right - CellSize \ 2, wnetrze.Top)
                pts2(2) = New Drawing.Point(wnetrze.Right - CellSize \ 2, wnetrze.Top + CellSize \ 4)
                pts2(3) = New Drawing.Point(wnetrze.Right - CellSize, wnetrze.Top + CellSize \ 4)
                pts2(4) = New Drawing.Point(wnetrze.Right - CellSize, wnetrze.Top + CellSize * 3 \ 4)
                pts2(5) = New Drawing.Point(wnetrze.Right - CellSize \ 2, wnetrze.Top + CellSize * 3 \ 4)
                pts2(6) = New Drawing.Point(wnetrze.Right - CellSize \ 2, wnetrze.Top + CellSize)
                par.g.FillPolygon(brRD, pts2)
            End If

            'Przycisk 1/2x
            If itm.Type = -1 OrElse itm.Type = 3 Then
                Dim rectStop As New Rectangle(wnetrze.Right - CellSize, wnetrze.Bottom - CellSize, CellSize, CellSize)
                Dim br As Brush = New Drawing2D.LinearGradientBrush(rectStop, color1, color2, Drawing2D.LinearGradientMode.ForwardDiagonal)
                Dim pts2(10) As Point
                pts2(0) = New Point(wnetrze.Right, wnetrze.Bottom - CellSize * 2 \ 5)
                pts2(1) = New Point(wnetrze.Right, wnetrze.Bottom - CellSize)
                pts2(2) = New Point(wnetrze.Right - CellSize * 4 \ 5, wnetrze.Bottom - CellSize)
                pts2(3) = New Point(wnetrze.Right - CellSize * 4 \ 5, wnetrze.Bottom - CellSize * 2 \ 5)
                pts2(4) = New Point(wnetrze.Right - CellSize, wnetrze.Bottom - CellSize * 2 \ 5)
                pts2(5) = New Point(wnetrze.Right - CellSize * 7 \ 10, wnetrze.Bottom)
                pts2(6) = New Point(wnetrze.Right - CellSize * 2 \ 5, wnetrze.Bottom - CellSize * 2 \ 5)
                pts2(7) = New Point(wnetrze.Right - CellSize * 3 \ 5, wnetrze.Bottom - CellSize * 2 \ 5)
                pts2(8) = New Point(wnetrze.Right - CellSize * 3 \ 5, wnetrze.Bottom - CellSize * 4 \ 5)
                pts2(9) = New Point(wnetrze.Right - CellSize \ 5, wnetrze.Bottom - CellSize * 4 \ 5)
                pts2(10) = New Point(wnetrze.Right - CellSize \ 5, wnetrze.Bottom - CellSize * 2 \ 5)
                par.g.FillPolygon(br, pts2)
            End If

        Else
            'przesuwnica pionowa
            'Przycisk UP
            If itm.Type = -1 OrElse itm.Type = 0 Then
                Dim rectUP As New Rectangle(wnetrze.Right - CellSize, wnetrze.Top, CellSize, CellSize)
                Dim brRD As Brush = New Drawing2D.LinearGradientBrush(rectUP, color1, color2, Drawing2D.LinearGradientMode.ForwardDiagonal)
                Dim pts2(6) As Drawing.Point
                pts2(0) = New Drawing.Point(wnetrze.Right - CellSize \ 2, wnetrze.Top)
                pts2(1) = New Drawing.Point(wnetrze.Right, wnetrze.Top + CellSize \ 2)
                pts2(2) = New Drawing.Point(wnetrze.Right - CellSize \ 4, wnetrze.Top + CellSize \ 2)
                pts2(3) = New Drawing.Point(wnetrze.Right - CellSize \ 4, wnetrze.Top + CellSize)
                pts2(4) = New Drawing.Point(wnetrze.Right - CellSize * 3 \ 4, wnetrze.Top + CellSize)
                pts2(5) = New Drawing.Point(wnetrze.Right - CellSize * 3 \ 4, wnetrze.Top + CellSize \ 2)
                pts2(6) = New Drawing.Point(wnetrze.Right - CellSize, wnetrze.Top + CellSize \ 2)
                par.g.FillPolygon(brRD, pts2)
            End If

            'Przycisk DOWN
            If itm.Type = -1 OrElse itm.Type = 1 Then
                Dim rectDOWN As New Rectangle(wnetrze.Right - CellSize, wnetrze.Bottom - CellSize, CellSize, CellSize)
                Dim brRD As Brush = New Drawing2D.LinearGradientBrush(rectDOWN, color1, color2, Drawing2D.LinearGradientMode.ForwardDiagonal)
                Dim pts2(6) As Drawing.Point
                pts2(0) = New Drawing.Point(wnetrze.Right - CellSize \ 2, wnetrze.Bottom - 2)
                pts2(1) = New Drawing.Point(wnetrze.Right - CellSize, wnetrze.Bottom - CellSize \ 2 - 2)
                pts2(2) = New Drawing.Point(wnetrze.Right - CellSize * 3 \ 4, wnetrze.Bottom - CellSize \ 2 - 2)
                pts2(3) = New Drawing.Point(wnetrze.Right - CellSize * 3 \ 4, wnetrze.Bottom - CellSize)
                pts2(4) = New Drawing.Point(wnetrze.Right - CellSize \ 4, wnetrze.Bottom - CellSize)
                pts2(5) = New Drawing.Point(wnetrze.Right - CellSize \ 4, wnetrze.Bottom - CellSize \ 2 - 2)
                pts2(6) = New Drawing.Point(wnetrze.Right, wnetrze.Bottom - CellSize \ 2 - 2)
                par.g.FillPolygon(brRD, pts2)
            End If

            'Przycisk 1/2x
            If itm.Type = -1 OrElse itm.Type = 3 Then
                Dim rectStop As New Rectangle(wnetrze.Right - CellSize, wnetrze.Bottom - CellSize, CellSize, CellSize)
                Dim br As Brush = New Drawing2D.LinearGradientBrush(rectStop, color1, color2, Drawing2D.LinearGradientMode.ForwardDiagonal)
                Dim pts2(10) As Point
                pts2(0) = New Point(wnetrze.Left + CellSize, wnetrze.Top + CellSize * 3 \ 5)
                pts2(1) = New Point(wnetrze.Left + CellSize, wnetrze.Top)
                pts2(2) = New Point(wnetrze.Left + CellSize * 1 \ 5, wnetrze.Top)
                pts2(3) = New Point(wnetrze.Left + CellSize * 1 \ 5, wnetrze.Top + CellSize * 3 \ 5)
                pts2(4) = New Point(wnetrze.Left, wnetrze.Top + CellSize * 3 \ 5)
                pts2(5) = New Point(wnetrze.Left + CellSize * 3 \ 10, wnetrze.Top + CellSize)
                pts2(6) = New Point(wnetrze.Left + CellSize * 3 \ 5, wnetrze.Top + CellSize * 3 \ 5)
                pts2(7) = New Point(wnetrze.Left + CellSize * 2 \ 5, wnetrze.Top + CellSize * 3 \ 5)
                pts2(8) = New Point(wnetrze.Left + CellSize * 2 \ 5, wnetrze.Top + CellSize * 1 \ 5)
                pts2(9) = New Point(wnetrze.Left + CellSize * 4 \ 5, wnetrze.Top + CellSize * 1 \ 5)
                pts2(10) = New Point(wnetrze.Left + CellSize * 4 \ 5, wnetrze.Top + CellSize * 3 \ 5)
                par.g.FillPolygon(br, pts2)
            End If

        End If

        MyBase.Anim_DrawOne(itm, par, wnetrze)
    End Sub

    Public Overrides Sub HandleOnDraw(ByVal par As Sheet_DrawParam, ByVal wnetrze As System.Drawing.Rectangle, ByVal KeyName As String)
        ' Turntable drawing works in a square of the smaller side, centred in the element; tmpX or
        ' top holds the offset along the longer side.
        If Me.IsTransferTable = False Then
            'Draw normal turn table
            Dim a, left, top, tmpX As Integer
            Dim br As Drawing2D.LinearGradientBrush

            If wnetrze.Width < wnetrze.Height Then
                left = wnetrze.Width : top = (wnetrze.Height - wnetrze.Width) \ 2 : tmpX = 0
            Else
                left = wnetrze.Height : top = 0 : tmpX = (wnetrze.Width - wnetrze.Height) \ 2
            End If

            Dim TurnCenter As New Point(wnetrze.X + tmpX + left \ 2, wnetrze.Y + top + left \ 2)

            ' rect1 is the outer ring, a third of a cell inside the square, and rect2, the pit,
            ' another third further in; track stubs fill the band between them.
            a = Me.Sheet.CellSizeInPixels \ 3
            Dim rect1 As New Rectangle(wnetrze.X + a + tmpX, wnetrze.Y + a + top, left - 2 * a, left - 2 * a)
            br = New System.Drawing.Drawing2D.LinearGradientBrush(rect1, Engine.Parameters.Turntable_KoloColor1, Engine.Parameters.Turntable_KoloColor2, Drawing2D.LinearGradientMode.ForwardDiagonal)
            par.g.FillEllipse(br, rect1)

            a = Me.Sheet.CellSizeInPixels \ 3
            Dim rect2 As New Rectangle(rect1.X + a, rect1.Y + a, rect1.Width - 2 * a, rect1.Height - 2 * a)
            br = New System.Drawing.Drawing2D.LinearGradientBrush(rect2, Engine.Parameters.Turntable_KoloColor2, Engine.Parameters.Turntable_KoloColor1, Drawing2D.LinearGradientMode.ForwardDiagonal)
            par.g.FillEllipse(br, rect2)

            ' Rotating the graphics transform by 360/Tracks_Count degrees per position turns the
            ' bridge onto its current track; positive angles turn clockwise on screen because y
            ' points down. The saved transform is restored afterwards.
            Dim Matrix As New Drawing2D.Matrix()
            Matrix.RotateAt(CSng(360 / Me.Tracks_Count * CurrentPosition), TurnCenter)
            Dim tmpMatrix As System.Drawing.Drawing2D.Matrix = par.g.Transform
            par.g.MultiplyTransform(Matrix)

            Dim l As Integer = rect2.Width \ 2
            Dim w As Integer = Me.Sheet.CellSizeInPixels \ 6

            ' The bridge spans the pit diameter and is a third of a cell thick; the cabin square
            ' sits on it near the right end, which is the end over the current track.
            Dim rectBelka As New Rectangle(TurnCenter.X - l, TurnCenter.Y - w, 2 * l, 2 * w)
            par.g.FillRectangle(New SolidBrush(Engine.Parameters.Turntable_BelkaColor), rectBelka)

            a = 2 * w
            Dim rectBudka As New Rectangle(TurnCenter.X + l - a - w, TurnCenter.Y - w - a, a, a)
            par.g.FillRectangle(New SolidBrush(Engine.Parameters.Turntable_BudkaColor), rectBudka)

            ' The train is drawn along the bridge's upper edge while the rotation is still in
            ' effect, so it turns with the bridge.
            DrawLoc(New Point(rectBelka.Left, rectBelka.Top), New Point(rectBelka.Right, rectBelka.Top), False, par)

            par.g.Transform = tmpMatrix

            If Me.CurrentPosition <> Me.RequiredPosition Then
                'obrotnica nie jest jeszcze w docelowym polozeniu, plys pokazuje sie na docelowym polozeniu
                Matrix = New Drawing2D.Matrix()
                Matrix.RotateAt(CSng(360 / Me.Tracks_Count * Me.RequiredPosition), TurnCenter)
                tmpMatrix = par.g.Transform
                par.g.MultiplyTransform(Matrix)

                l = rect2.Width \ 2
                w = Me.Sheet.CellSizeInPixels \ 6

                rectBelka = New Rectangle(TurnCenter.X - l, TurnCenter.Y - w, 2 * l, 2 * w)
                ' The target is shown as outlines only, with pens inset so the outline stays
                ' inside the rectangles.
                par.g.DrawRectangle(New Pen(Engine.Parameters.Turntable_BelkaEcho, CSng(par.HalfLineWidth)) With {.Alignment = Drawing2D.PenAlignment.Inset}, rectBelka)

                a = 2 * w
                rectBudka = New Rectangle(TurnCenter.X + l - a - w, TurnCenter.Y - w - a, a, a)
                par.g.DrawRectangle(New Pen(Engine.Parameters.Turntable_BudkaEcho, CSng(par.HalfLineWidth)) With {.Alignment = Drawing2D.PenAlignment.Inset}, rectBudka)

                par.g.Transform = tmpMatrix
            End If

            Dim brOdcinki As New System.Drawing.SolidBrush(Engine.Parameters.Turntable_odcinekColor)

            Dim w2 As Integer = par.HalfLineWidth
            a = (rect1.Width - rect2.Width) \ 2


            Dim _pen As Pen = New Pen(Sheet.Engine.Parameters.Tor_Ramka)

            ' Each present track gets a stub in the ring band at its angle and, when it has an
            ' exit, a polygon from the stub end to the middle of its border cell.
            For i As Integer = 0 To Tracks_Count - 1
                If Me.Tracks(i).IsPresent Then
                    'location on wire
                    tmpMatrix = par.g.Transform
                    Matrix = New Drawing2D.Matrix()
                    Matrix.RotateAt(CSng(360 / Me.m_Tracks_Count * i), TurnCenter)
                    par.g.MultiplyTransform(Matrix)

                    Dim rectOdcinek As New Rectangle(rect2.Right, TurnCenter.Y - w2, a, 2 * w2)
                    par.g.FillRectangle(brOdcinki, rectOdcinek)

                    Dim pts2(3) As Drawing.Point
                    pts2(1) = New Drawing.Point(rect2.Right + a, TurnCenter.Y - w2)
                    pts2(0) = New Drawing.Point(rect2.Right + a, TurnCenter.Y + w2)
                    ' Only the rotation matrix is applied to the stub-end points, so once the
                    ' transform is restored they lie in the same unrotated space as the border
                    ' points.
                    Matrix.TransformPoints(pts2)

                    par.g.Transform = tmpMatrix

                    Dim ExitNumber As Integer
                    Dim ExitSite As Corners = Corners.aaNon

                    ExitSite = Me.Tracks(i).BorderExitSite
                    ' Exit numbers are one-based; 0 becomes -1 here, and such a track keeps only
                    ' its stub.
                    ExitNumber = Me.Tracks(i).BorderExitNumber - 1

                    'pts2(2), pts2(3) - socket entry point
                    Dim ok2 As Boolean = False
                    ' Socket points sit on the border at the centre of the exit cell, half a line
                    ' width either side. Example: cell size 20 and exit number 3 on the right give
                    ' y = top + 40 + 10 ± w2. The order per side matches the frame lines drawn
                    ' from pts(0) to pts(3) and from pts(1) to pts(2).
                    If ExitNumber >= 0 Then
                        If ExitSite = Corners.Corner3_Right Then
                            pts2(2) = New Drawing.Point(wnetrze.Right, wnetrze.Top + Me.Sheet.CellSizeInPixels * ExitNumber + Me.Sheet.CellSizeInPixels \ 2 - w2)
                            pts2(3) = New Drawing.Point(wnetrze.Right, wnetrze.Top + Me.Sheet.CellSizeInPixels * ExitNumber + Me.Sheet.CellSizeInPixels \ 2 + w2)
                            ok2 = True
                        ElseIf ExitSite = Corners.Corner5_Bottom Then
                            pts2(2) = New Drawing.Point(wnetrze.Left + Me.Sheet.CellSizeInPixels * ExitNumber + Me.Sheet.CellSizeInPixels \ 2 + w2, wnetrze.Bottom)
                            pts2(3) = New Drawing.Point(wnetrze.Left + Me.Sheet.CellSizeInPixels * ExitNumber + Me.Sheet.CellSizeInPixels \ 2 - w2, wnetrze.Bottom)
                            ok2 = True
                        ElseIf ExitSite = Corners.Corner7_Left Then
                            pts2(2) = New Drawing.Point(wnetrze.Left, wnetrze.Top + Me.Sheet.CellSizeInPixels * ExitNumber + Me.Sheet.CellSizeInPixels \ 2 + w2)
                            pts2(3) = New Drawing.Point(wnetrze.Left, wnetrze.Top + Me.Sheet.CellSizeInPixels * ExitNumber + Me.Sheet.CellSizeInPixels \ 2 - w2)
                            ok2 = True
                        ElseIf ExitSite = Corners.Corner1_Top Then
                            pts2(2) = New Drawing.Point(wnetrze.Left + Me.Sheet.CellSizeInPixels * ExitNumber + Me.Sheet.CellSizeInPixels \ 2 - w2, wnetrze.Top)
                            pts2(3) = New Drawing.Point(wnetrze.Left + Me.Sheet.CellSizeInPixels * ExitNumber + Me.Sheet.CellSizeInPixels \ 2 + w2, wnetrze.Top)
                            ok2 = True
                        End If
                    End If


                    If ok2 Then
                        ' The colour is chosen by the track's Number rather than its index, like
                        ' the corner GetNeighbourCell_InXYCorner_to_Corner returns.
                        Dim br2 As Brush = Rysuj_Kolor(CType(CInt(Corners.Turntable_TrackNo) + Me.Tracks(i).Number - 1, Corners), Corners.aaNon, False)
                        par.g.FillPolygon(br2, pts2)

                        par.g.DrawLine(_pen, pts2(0), pts2(3))
                        par.g.DrawLine(_pen, pts2(1), pts2(2))
                    End If
                End If
            Next


            ' In design mode the one-based track numbers go in the middle of the ring band at each
            ' track's angle, using the same clockwise angles as the stubs.
            If par.IsDesignMode AndAlso par.TurnTable_NumberFont IsNot Nothing Then
                '-------------obrotnica bez przesuwnicy------------------
                a = (rect1.Width - rect2.Width) \ 4
                Dim La As Integer = rect2.Width \ 2 + a

                For i As Integer = 0 To m_Tracks_Count - 1
                    Dim textSize As SizeF = par.g.MeasureString((i + 1).ToString(), par.TurnTable_NumberFont, 200)

                    par.g.DrawString((i + 1).ToString(), par.TurnTable_NumberFont, Brushes.White, CSng(Math.Cos(i / Me.Tracks_Count * 2 * Math.PI) * La + TurnCenter.X - textSize.Width \ 2), CSng(Math.Sin(i / Me.Tracks_Count * 2 * Math.PI) * La + TurnCenter.Y - a))
                Next i
            End If

        Else
            'Draw Transfer Table
            If Me.IsVerticalTransfertable Then
                'Transfer Table - vertical
                Dim br As Drawing2D.LinearGradientBrush


                ' Vertical transfer table: rect1 is the pit frame, inset two thirds of a cell left
                ' and right so tracks can reach the side borders; rect2 is the pit floor inside
                ' it.
                Dim a As Integer = Me.Sheet.CellSizeInPixels * 2 \ 3
                Dim translMoveY As Integer = 0
                Dim rect1 As New Rectangle(wnetrze.X + a, wnetrze.Y + translMoveY, wnetrze.Width - 2 * a, wnetrze.Height - 2 * translMoveY)
                br = New System.Drawing.Drawing2D.LinearGradientBrush(rect1, Engine.Parameters.TransferTable_BrzegColor1, Engine.Parameters.TransferTable_BrzegColor2, Drawing2D.LinearGradientMode.ForwardDiagonal)
                par.g.FillRectangle(br, rect1)

                a = Me.Sheet.CellSizeInPixels \ 3
                translMoveY = Me.Sheet.CellSizeInPixels \ 3
                Dim rect2 As New Rectangle(rect1.X + a, rect1.Y + translMoveY, rect1.Width - 2 * a, rect1.Height - 2 * translMoveY)
                br = New System.Drawing.Drawing2D.LinearGradientBrush(rect2, Engine.Parameters.TransferTable_BrzegColor2, Engine.Parameters.TransferTable_BrzegColor1, Drawing2D.LinearGradientMode.ForwardDiagonal)
                par.g.FillRectangle(br, rect2)

                ' Each position owns an equal slice of the height and the bridge is centred in its
                ' slice. Example: cell size 20, height 80 px and 24 tracks give slices of about
                ' 6.67 px and halfStep 3, so position 5 draws at about top + 33.
                Dim heightByOneStep As Double = CDbl(wnetrze.Height) / CDbl(m_Tracks_Count \ 2)
                Dim halfStep As Integer = CInt(heightByOneStep) \ 2

                translMoveY = Me.Sheet.CellSizeInPixels \ 6
                Dim ostImage As Integer = CInt(wnetrze.Y + halfStep - translMoveY + Me.CurrentPosition * heightByOneStep)

                Dim rectBelka As New Rectangle(rect2.Left, ostImage, rect2.Width, 2 * translMoveY) 'belka obrotnicy
                par.g.FillRectangle(New SolidBrush(Engine.Parameters.TransferTable_BelkaColor), rectBelka)

                a = 2 * translMoveY
                Dim rectBudka As New Rectangle(rectBelka.Right - translMoveY - a, rectBelka.Top - a, a, a) 'budka obrotnicy
                par.g.FillRectangle(New SolidBrush(Engine.Parameters.TransferTable_BudkaColor), rectBudka)

                ' The bridge is horizontal here, so DrawLoc gets Vertical = False.
                DrawLoc(New Point(rectBelka.Left, rectBelka.Top), New Point(rectBelka.Right, rectBelka.Top), False, par)

                If Me.RequiredPosition <> Me.CurrentPosition Then
                    'zaznaczenie polozenia docelowego
                    translMoveY = Me.Sheet.CellSizeInPixels \ 6
                    ostImage = CInt(wnetrze.Y + halfStep - translMoveY + Me.RequiredPosition * heightByOneStep)

                    rectBelka = New Rectangle(rect2.Left, ostImage, rect2.Width, 2 * translMoveY) 'belka obrotnicy
                    par.g.FillRectangle(New SolidBrush(Engine.Parameters.TransferTable_BelkaEcho), rectBelka)

                    a = 2 * translMoveY
                    rectBudka = New Rectangle(rectBelka.Right - translMoveY - a, rectBelka.Top - a, a, a) 'budka obrotnicy
                    par.g.FillRectangle(New SolidBrush(Engine.Parameters.TransferTable_BudkaEcho), rectBudka)
                End If

                Dim brOdcinki As New System.Drawing.SolidBrush(Engine.Parameters.TransferTable_odcinekColor)
                Dim w2 As Integer = par.HalfLineWidth


                Dim i As Integer, ostLocImage As Integer
                Dim MaJakikolWyjazdu As Boolean = True
                'odcinki na strone lewa i prawa
                Dim pts(3) As Point
                Dim _pen As Pen = New Pen(Sheet.Engine.Parameters.Tor_Ramka)

                For i = 0 To m_Tracks_Count - 1
                    ' Tracks 2k and 2k+1 share the y of position k; even tracks go to the left
                    ' border, odd tracks to the right.
                    ostLocImage = CInt(wnetrze.Y + halfStep + (i \ 2) * heightByOneStep)
                    If Tracks(i).IsPresent Then
                        'narysowanie odcinka
                        Dim ExitNumber As Integer

                        ExitNumber = Me.Tracks(i).BorderExitNumber - 1 'numer wyjazdu w pionie
                        ' A track with exit number 0 keeps its stub but gets no link polygon; pts
                        ' is reused between tracks and filled only when there is an exit.
                        MaJakikolWyjazdu = (ExitNumber >= 0)


                        If i Mod 2 = 0 Then
                            'left track

                            'belka tym powinna być rysowana szersza, dlatego +-w2+1 a nie +-w2 (ten +1 daje to)
                            Dim rectOdcinek As New Rectangle(rect1.Left, ostLocImage - w2, rect2.Left - rect1.Left, 2 * w2 + 1)
                            par.g.FillRectangle(brOdcinki, rectOdcinek)

                            If (MaJakikolWyjazdu) Then
                                pts(0) = New Point(rect1.Left, ostLocImage + w2)
                                pts(1) = New Point(rect1.Left, ostLocImage - w2)
                                pts(2) = New Point(wnetrze.Left, wnetrze.Top + Me.Sheet.CellSizeInPixels * ExitNumber + Me.Sheet.CellSizeInPixels \ 2 - w2)
                                pts(3) = New Point(wnetrze.Left, wnetrze.Top + Me.Sheet.CellSizeInPixels * ExitNumber + Me.Sheet.CellSizeInPixels \ 2 + w2)
                            End If

                        Else
                            'right track
                            Dim rectOdcinek As New Rectangle(rect2.Right, ostLocImage - w2, rect1.Right - rect2.Right, 2 * w2 + 1)
                            par.g.FillRectangle(brOdcinki, rectOdcinek)

                            If (MaJakikolWyjazdu) Then
                                pts(0) = New Point(rect1.Right, ostLocImage + w2)
                                pts(1) = New Point(rect1.Right, ostLocImage - w2)
                                pts(2) = New Point(wnetrze.Right, wnetrze.Top + Me.Sheet.CellSizeInPixels * ExitNumber + Me.Sheet.CellSizeInPixels \ 2 - w2)
                                pts(3) = New Point(wnetrze.Right, wnetrze.Top + Me.Sheet.CellSizeInPixels * ExitNumber + Me.Sheet.CellSizeInPixels \ 2 + w2)
                            End If
                        End If

                        If MaJakikolWyjazdu Then
                            Dim br2 As Brush = Rysuj_Kolor(CType(CInt(Corners.Turntable_TrackNo) + Me.Tracks(i).Number - 1, Corners), Corners.aaNon, False)
                            par.g.FillPolygon(br2, pts)

                            par.g.DrawLine(_pen, pts(0), pts(3))
                            par.g.DrawLine(_pen, pts(1), pts(2))
                        End If
                    End If

                    If par.IsDesignMode AndAlso par.TurnTable_NumberFont IsNot Nothing Then
                        If i Mod 2 = 0 Then
                            par.g.DrawString((i + 1).ToString, par.TurnTable_NumberFont, Brushes.White, rect1.Left, CSng(ostLocImage - 2 * w2))
                        Else
                            par.g.DrawString((i + 1).ToString(), par.TurnTable_NumberFont, Brushes.White, rect2.Right, CSng(ostLocImage - 2 * w2))
                        End If
                    End If
                Next i

            Else
                'Transfer Table - horizontal
                Dim br As Drawing2D.LinearGradientBrush


                ' Horizontal transfer table: the same layout turned a quarter turn; positions run
                ' along the width, odd tracks lead to the top border and even tracks to the
                ' bottom.
                Dim a As Integer = 0
                Dim translMoveY As Integer = Me.Sheet.CellSizeInPixels * 2 \ 3
                Dim rect1 As New Rectangle(wnetrze.X + a, wnetrze.Y + translMoveY, wnetrze.Width - 2 * a, wnetrze.Height - 2 * translMoveY)
                br = New System.Drawing.Drawing2D.LinearGradientBrush(rect1, Engine.Parameters.TransferTable_BrzegColor1, Engine.Parameters.TransferTable_BrzegColor2, Drawing2D.LinearGradientMode.ForwardDiagonal)
                par.g.FillRectangle(br, rect1)

                a = Me.Sheet.CellSizeInPixels \ 3
                translMoveY = Me.Sheet.CellSizeInPixels \ 3
                Dim rect2 As New Rectangle(rect1.X + a, rect1.Y + translMoveY, rect1.Width - 2 * a, rect1.Height - 2 * translMoveY)
                br = New System.Drawing.Drawing2D.LinearGradientBrush(rect2, Engine.Parameters.TransferTable_BrzegColor2, Engine.Parameters.TransferTable_BrzegColor1, Drawing2D.LinearGradientMode.ForwardDiagonal)
                par.g.FillRectangle(br, rect2)

                ' Example: cell size 20, width 80 px and 24 tracks give slices of about 6.67 px,
                ' halfStep 3 and a 6 px wide bridge, so position 2 draws at about left + 13.
                Dim widthByOneStep As Double = CDbl(wnetrze.Width) / CDbl(m_Tracks_Count \ 2)
                Dim halfStep As Integer = CInt(widthByOneStep) \ 2

                a = Me.Sheet.CellSizeInPixels \ 6
                Dim ostImage As Integer = CInt(wnetrze.X + halfStep - a + Me.CurrentPosition * widthByOneStep)

                Dim rectBelka As New Rectangle(ostImage, rect2.Y, 2 * a, rect2.Height) 'belka obrotnicy
                par.g.FillRectangle(New SolidBrush(Engine.Parameters.TransferTable_BelkaColor), rectBelka)

                translMoveY = 2 * a
                Dim rectBudka As New Rectangle(rectBelka.Left - a, rectBelka.Top, translMoveY, translMoveY) 'budka obrotnicy
                par.g.FillRectangle(New SolidBrush(Engine.Parameters.TransferTable_BudkaColor), rectBudka)

                ' The bridge is vertical here, so DrawLoc gets Vertical = True with the points
                ' given from bottom to top.
                DrawLoc(New Point(rectBelka.Left, rectBelka.Bottom), New Point(rectBelka.Left, rectBelka.Top), True, par)

                If Me.RequiredPosition <> Me.CurrentPosition Then
                    'zaznaczenie polozenia docelowego
                    a = Me.Sheet.CellSizeInPixels \ 6
                    ostImage = CInt(wnetrze.X + halfStep - a + Me.RequiredPosition * widthByOneStep)

                    rectBelka = New Rectangle(ostImage, rect2.Y, 2 * a, rect2.Height) 'belka obrotnicy
                    par.g.FillRectangle(New SolidBrush(Engine.Parameters.TransferTable_BelkaEcho), rectBelka)

                    translMoveY = 2 * a
                    rectBudka = New Rectangle(rectBelka.Left - a, rectBelka.Top, translMoveY, translMoveY) 'budka obrotnicy
                    par.g.FillRectangle(New SolidBrush(Engine.Parameters.TransferTable_BudkaEcho), rectBudka)
                End If

                Dim brOdcinki As New System.Drawing.SolidBrush(Engine.Parameters.TransferTable_odcinekColor)
                Dim w2 As Integer = par.HalfLineWidth


                Dim i As Integer, ostLocImage As Integer
                Dim MaJakikolWyjazdu As Boolean = True
                'odcinki na strone gorna i dolna
                Dim pts(3) As Point

                Dim _pen As Pen = New Pen(Sheet.Engine.Parameters.Tor_Ramka)

                For i = 0 To m_Tracks_Count - 1
                    ostLocImage = CInt(wnetrze.X + halfStep + (i \ 2) * widthByOneStep)
                    If Tracks(i).IsPresent Then
                        'narysowanie odcinka
                        Dim ExitNumber As Integer

                        ExitNumber = Me.Tracks(i).BorderExitNumber - 1 'numer wyjazdu w poziomie
                        MaJakikolWyjazdu = (ExitNumber >= 0)

                        If i Mod 2 <> 0 Then
                            'top track

                            'belka powinna być rysowana szersza, dlatego +-w2+1 a nie +-w2 (ten +1 daje to)
                            Dim rectOdcinek As New Rectangle(ostLocImage - w2, rect1.Top, 2 * w2 + 1, rect2.Top - rect1.Top)
                            par.g.FillRectangle(brOdcinki, rectOdcinek)

                            If (MaJakikolWyjazdu) Then
                                pts(0) = New Point(ostLocImage + w2, rect1.Top)
                                pts(1) = New Point(ostLocImage - w2, rect1.Top)
                                pts(2) = New Point(wnetrze.Left + Me.Sheet.CellSizeInPixels * ExitNumber + Me.Sheet.CellSizeInPixels \ 2 - w2, wnetrze.Top)
                                pts(3) = New Point(wnetrze.Left + Me.Sheet.CellSizeInPixels * ExitNumber + Me.Sheet.CellSizeInPixels \ 2 + w2, wnetrze.Top)
                            End If

                        Else
                            'bottom track
                            Dim rectOdcinek As New Rectangle(ostLocImage - w2, rect2.Bottom, 2 * w2 + 1, rect1.Bottom - rect2.Bottom)
                            par.g.FillRectangle(brOdcinki, rectOdcinek)

                            If (MaJakikolWyjazdu) Then
                                pts(0) = New Point(ostLocImage + w2, rect1.Bottom)
                                pts(1) = New Point(ostLocImage - w2, rect1.Bottom)
                                pts(2) = New Point(wnetrze.Left + Me.Sheet.CellSizeInPixels * ExitNumber + Me.Sheet.CellSizeInPixels \ 2 - w2, wnetrze.Bottom)
                                pts(3) = New Point(wnetrze.Left + Me.Sheet.CellSizeInPixels * ExitNumber + Me.Sheet.CellSizeInPixels \ 2 + w2, wnetrze.Bottom)
                            End If
                        End If

                        If MaJakikolWyjazdu Then
                            Dim br2 As Brush = Rysuj_Kolor(CType(CInt(Corners.Turntable_TrackNo) + Me.Tracks(i).Number - 1, Corners), Corners.aaNon, False)
                            par.g.FillPolygon(br2, pts)

                            par.g.DrawLine(_pen, pts(0), pts(3))
                            par.g.DrawLine(_pen, pts(1), pts(2))
                        End If
                    End If

                    If par.IsDesignMode AndAlso par.TurnTable_NumberFont IsNot Nothing Then
                        If i Mod 2 <> 0 Then
                            par.g.DrawString((i + 1).ToString(), par.TurnTable_NumberFont, Brushes.White, CSng(ostLocImage - 2 * w2), rect1.Top)
                        Else
                            par.g.DrawString((i + 1).ToString(), par.TurnTable_NumberFont, Brushes.White, CSng(ostLocImage - 2 * w2), rect2.Bottom)
                        End If
                    End If
                Next i
            End If
        End If
        ' Buttons are drawn last, on top of the table.
        Anim_OnDraw(par, wnetrze)
    End Sub

    ''' <summary>
    ''' Draws the train along the bridge edge from UpperLeft to UpperRight. If the block holds no
    ''' train, the PreviousBlock chain is followed to the first block that has one, and that train
    ''' is drawn darkened with gamma 0.2. Nothing is drawn while the engine direction is Unknown.
    ''' </summary>
    Private Sub DrawLoc(ByVal UpperLeft As Point, ByVal UpperRight As Point, ByVal Vertical As Boolean, ByVal par As Sheet_DrawParam)
        Dim loco As Train = Nothing
        Dim imatr As Imaging.ImageAttributes = Nothing
        If Me.Block IsNot Nothing Then
            If Me.Block.CurrentTrain IsNot Nothing Then
                loco = Me.Block.CurrentTrain
            Else
                Dim bl As Block = Me.Block.PreviousBlock
                If Me.Block.PreviousBlock IsNot Nothing Then
                    Do
                        If bl.CurrentTrain IsNot Nothing Then
                            loco = bl.CurrentTrain
                            Exit Do
                        End If
                        If bl.PreviousBlock Is Nothing Then Exit Do
                        bl = bl.PreviousBlock
                    Loop
                    imatr = New Imaging.ImageAttributes()
                    imatr.SetGamma(0.2)
                End If
            End If
        End If

        ' Both the picture and the name need a known engine direction to choose their facing.
        If loco IsNot Nothing AndAlso Me.Block.CurrentEngineDirection <> WelraTix.Block.BlockEnds.Unknown Then
            If loco.Picture Is Nothing = False Then
                'Locos with picture
                Dim pts(2) As Drawing.Point
                Dim tmp As Integer


                ' b selects the bridge end the two-cell picture is anchored to: the engine
                ' direction, flipped by CurrentTrainHasEngineOnEnd.
                Dim b As Boolean = (Me.Block.CurrentEngineDirection = Block.BlockEnds.RightTopEnd) Xor Me.Block.CurrentTrainHasEngineOnEnd


                If Vertical = False Then
                    If b = False Then
                        UpperRight.X = UpperLeft.X + Me.Sheet.CellSizeInPixels * 2
                    Else
                        UpperLeft.X = UpperRight.X - Me.Sheet.CellSizeInPixels * 2
                    End If
                Else
                    If b = False Then
                        UpperRight.Y = UpperLeft.Y - Me.Sheet.CellSizeInPixels * 2
                    Else
                        UpperLeft.Y = UpperRight.Y + Me.Sheet.CellSizeInPixels * 2
                    End If
                End If

                ' DrawImage with three points maps the picture's upper-left, upper-right and
                ' lower-left corners onto pts, so pts(2) sets the thickness of two thirds of a
                ' cell.
                pts(0) = UpperLeft
                pts(1) = UpperRight
                If Vertical = False Then
                    pts(2) = New Point(UpperLeft.X, CInt(UpperLeft.Y + Me.Sheet.CellSizeInPixels * 2 / 3.0))
                Else
                    pts(2) = New Point(CInt(UpperLeft.X + Me.Sheet.CellSizeInPixels * 2 / 3.0), UpperLeft.Y)
                End If
                ' For LeftBottomEnd the first two points swap along the bridge axis and the third
                ' follows the new first point, which mirrors the picture.
                If Me.Block.CurrentEngineDirection = Block.BlockEnds.LeftBottomEnd Then
                    'flip points
                    If Vertical Then
                        tmp = pts(0).Y
                        pts(0).Y = pts(1).Y
                        pts(2).Y = pts(1).Y
                        pts(1).Y = tmp
                    Else
                        tmp = pts(0).X
                        pts(0).X = pts(1).X
                        pts(2).X = pts(1).X
                        pts(1).X = tmp
                    End If
                End If

                par.g.DrawImage(loco.Picture, pts, New Drawing.Rectangle(0, 0, loco.Picture.Width, loco.Picture.Height), Drawing.GraphicsUnit.Pixel, imatr)
            Else
                'LokoMala na pulpicie, podpisane
                Dim font As System.Drawing.Font
                Dim stl As FontStyle
                ' Without a picture the train's name is written on the bridge, underlined when
                ' CurrentTrainHasEngineOnEnd is set.
                If Me.Block.CurrentTrainHasEngineOnEnd = False Then
                    stl = FontStyle.Regular
                Else
                    stl = FontStyle.Underline
                End If

                font = New Drawing.Font("Arial", CSng(par.FontSize), stl)
                Dim sFormat As New StringFormat()
                sFormat.LineAlignment = StringAlignment.Center
                If Vertical Then sFormat.FormatFlags = StringFormatFlags.DirectionVertical

                ' The XOR of engine direction, that flag and the orientation picks the end the
                ' text is aligned to, so it follows the same end as a picture would.
                If (Me.Block.CurrentEngineDirection = Block.BlockEnds.RightTopEnd) Xor Me.Block.CurrentTrainHasEngineOnEnd Xor Vertical Then
                    sFormat.Alignment = StringAlignment.Far
                Else
                    sFormat.Alignment = StringAlignment.Near
                End If

                Dim wnetrze As System.Drawing.RectangleF
                If Not Vertical Then
                    wnetrze = New Drawing.RectangleF(CSng(UpperLeft.X), CSng(UpperLeft.Y), CSng(UpperRight.X - UpperLeft.X), CSng((Me.Sheet.CellSizeInPixels * 2) / 3.0))
                Else
                    wnetrze = New Drawing.RectangleF(CSng(UpperRight.X), CSng(UpperRight.Y), CSng((Me.Sheet.CellSizeInPixels * 2) / 3.0), CSng(UpperLeft.Y - UpperRight.Y))
                End If
                par.g.DrawString(loco.Name, font, Drawing.Brushes.White, wnetrze, sFormat)
                Return
            End If
        End If
    End Sub

    ''' <summary>
    ''' Every setting change also redraws the element.
    ''' </summary>
    Public Overrides Sub SetDirty()
        MyBase.SetDirty()
        Redraw()
    End Sub

#End Region


#Region "Operations"
    ''' <summary>
    ''' Movement state, advanced only by NextOperation and reset to Idle by the error paths. Any
    ''' state but Idle makes CanChangeState answer CanNot_Wait and makes StartRotating leave the run
    ''' to the machine already running.
    ''' </summary>
    Private m_State As States
    Private Enum States
        Idle
        WaitingBetween
        WaitingForStart
        Rotating
        WaitingForStop
    End Enum


    ''' <summary>
    ''' Completion callbacks of the current run, each added once. All are called when the run
    ''' returns to Idle, or with the exception when it fails; the list is replaced first, so a
    ''' callback that starts a new operation registers in a fresh list.
    ''' </summary>
    Private m_ListOfEOF As New List(Of EndOfJobCallback)()

    ''' <summary>
    ''' Pending wait, either the pause between steps or the duration of one step; Timer_Timeout
    ''' clears it.
    ''' </summary>
    Private m_Timer As Timer.TimerWpis
    ''' <summary>
    ''' End time of the last step; MinValue means the first step of a run doesn't wait for
    ''' BetweenStepTimeSec.
    ''' </summary>
    Private m_EndOfLastMovingTime As DateTime = DateTime.MinValue

    Private m_NewPosition As Integer 'docelowa pozycja obrotnicy po tym, jak osiagnie kolejny tor
    ''' <summary>
    ''' Reset to -1 whenever a run ends or fails.
    ''' </summary>
    Private m_LastDirection As Integer = -1 'ostatni kierunek obrotu (-1: nieznany)

    ''' <summary>
    ''' Entry for every movement request: buttons, the RequiredPosition setter, routes and remote
    ''' messages. It checks reservations, turns the operation into a new RequiredPosition, then
    ''' either forwards it to the server in remote mode or starts the local state machine and
    ''' broadcasts the new target.
    ''' </summary>
    Public Overloads Sub DoOperation(ByVal Operation As Operations_UI, ByVal param As Integer, ByVal ReservedByRoute As Route, ByVal callback As EndOfJobCallback, ByVal ServerCtx As IRemoteClient.ServerClientCtx)
        ' A refusal is reported as an exception to the callback if there is one, otherwise logged;
        ' it isn't thrown to the caller.
        If CanChangeState_UI(ReservedByRoute) <> CanChangeState_Answer.Yes Then
            Dim Ex As New ApplicationException(My.Resources.TurnTable_CantChange)
            If callback IsNot Nothing Then
                callback.CallCallback(Nothing, Ex)
            Else
                Engine.Log_Exception(Ex, Name)
            End If
            Exit Sub
        End If

        Dim newPosition As Integer
        Select Case Operation
            Case Operations_UI.GotoNTrack
                ' The allowed range depends on the mode: 0..Tracks_Count-1 for a turntable,
                ' 0..Tracks_Count/2-1 for a transfer table; targets outside it throw.
                If param < 0 Then Throw New ArgumentException("New RequiredPosition can't be less than 0!")
                If Not Me.IsTransferTable Then
                    If param >= Tracks_Count Then Throw New ArgumentException("New RequiredPosition can't be greater than " & CStr(Tracks_Count - 1))
                ElseIf param >= Tracks_Count \ 2 Then
                    Throw New ArgumentException("New RequiredPosition can't be greater than " & CStr(Tracks_Count \ 2 - 1))
                End If
                newPosition = param

            Case Operations_UI.Turn180
                m_Send180TurnToDriver = True
                ' A turntable moves to the opposite position; a transfer table keeps its position,
                ' and only the 180 flag is set.
                newPosition = (Me.CurrentPosition + Me.Tracks_Count \ 2) Mod Me.Tracks_Count
                If Me.IsTransferTable Then newPosition = Me.CurrentPosition

            ' Steps down from the current target, not the current position, so repeated clicks
            ' push the target further while the table is still moving. A turntable search wraps
            ' and stops at the first position with a present track under either end, or back at
            ' the starting target. Example with 24 tracks, target 0 and only tracks 3 and 15
            ' present: the search runs 23, 22, … and stops at 15.
            Case Operations_UI.StartLeftUpTurn
                'Poszukiwanie kolejnego toru, na ktory moze pojechac obrotnica
                Dim i As Integer = m_RequiredPosition - 1

                If Not Me.IsTransferTable Then
                    'obrotnica
                    Do
                        If i < 0 Then i = Tracks_Count - 1
                        If ((Me.Tracks(i).IsPresent OrElse Me.Tracks((i + Me.Tracks_Count \ 2) Mod Me.Tracks_Count).IsPresent) OrElse i = m_RequiredPosition) Then Exit Do
                        i -= 1
                    Loop
                Else
                    'przesuwnica
                    Do
                        ' A transfer table doesn't wrap: with no usable position below the target
                        ' the request is dropped without any change or callback.
                        If i < 0 Then Exit Sub
                        If Me.Tracks(i * 2).IsPresent OrElse Me.Tracks(i * 2 + 1).IsPresent Then Exit Do
                        i -= 1
                    Loop
                End If
                newPosition = i

            ' Same search upward; the turntable wraps past the last position to 0, and the
            ' transfer table drops the request past the last pair.
            Case Operations_UI.StartRightDownTurn
                'Poszukiwanie kolejnego toru, na ktory moze pojechac obrotnica
                Dim i As Integer = m_RequiredPosition + 1

                If Not Me.IsTransferTable Then
                    'obrotnica
                    Do
                        If i >= Tracks_Count Then i = 0
                        If ((Me.Tracks(i).IsPresent OrElse Me.Tracks((i + Me.Tracks_Count \ 2) Mod Me.Tracks_Count).IsPresent) OrElse i = m_RequiredPosition) Then Exit Do
                        i += 1
                    Loop
                Else
                    'przesuwnica
                    Do
                        If i >= Tracks_Count \ 2 Then Exit Sub
                        If Me.Tracks(i * 2).IsPresent OrElse Me.Tracks(i * 2 + 1).IsPresent Then Exit Do
                        i += 1
                    Loop
                End If
                newPosition = i

            Case Operations_UI.StopTurn
                ' While idle or pausing, stopping means staying where the table is; during a step
                ' the target becomes the track that step heads for, so the step finishes and the
                ' motor stops there.
                If m_State = States.Idle Or m_State = States.WaitingBetween Then
                    newPosition = CurrentPosition
                Else
                    newPosition = m_NewPosition
                End If

            Case Else
                Throw New ApplicationException("Unknow turntable operation: " & CStr(CInt(Operation)))
        End Select

        'Register new required position
        m_RequiredPosition = newPosition
        ' The new target is stored before anything moves, so a running step sees it at its next
        ' decision; m_SendReqPosToDriver asks NextOperation to pass it to the driver.
        m_SendReqPosToDriver = True
        Redraw()

        ' In remote mode the server performs the movement; only the request, with its callback, is
        ' sent.
        If Me.Engine IsNot Nothing AndAlso Me.Engine.isRemoteMode Then
            Me.Engine.RemoteClient_SendOperationToServer(New IRemoteClient.ClientToServerMessage(IRemoteClient.ClientToServerMessage.Operations.Turntable, Me, CurrentPosition, newPosition, callback))
        Else
            ' A request that came from a server client gets its callback answered at once, while
            ' the movement runs without a callback; local requests get their callback when the run
            ' ends.
            If ServerCtx IsNot Nothing Then
                StartRotating(Nothing)
                If callback IsNot Nothing Then callback.CallCallback()
            Else
                StartRotating(callback)
            End If
            ' Broadcasts the current and required positions to listeners, passing ServerCtx along.
            If Me.Engine IsNot Nothing Then Me.Engine.SRCPSever_SendToInfos(New IRemoteClient.ClientToServerMessage(IRemoteClient.ClientToServerMessage.Operations.Turntable, Me, CurrentPosition, RequiredPosition, Nothing), ServerCtx)
        End If
    End Sub

    ''' <summary>
    ''' Registers the callback once and starts the state machine only when it is idle; a running
    ''' machine picks up the new target by itself.
    ''' </summary>
    Private Sub StartRotating(ByVal callback As EndOfJobCallback)
        If callback IsNot Nothing Then
            If m_ListOfEOF.IndexOf(callback) < 0 Then m_ListOfEOF.Add(callback)
        End If
        If m_State <> States.Idle Then Exit Sub
        NextOperation()
    End Sub


    ''' <summary>
    ''' Advances the movement state machine as far as it can without waiting, then stores the state.
    ''' The cycle is Idle, WaitingBetween (pause after the last step), WaitingForStart (driver
    ''' starting, direction fixed), Rotating (timer for one step), WaitingForStop (driver stopping),
    ''' and back to Idle with CurrentPosition one track further. WyslijStart marks that this pass
    ''' must stop and wait for a timer or driver callback, both of which call back into this method.
    ''' </summary>
    Private Sub NextOperation()
        Dim timeEnd As DateTime
        Dim NewTimer As Boolean = False
        Dim WyslijStart As Boolean = False
        Dim ProbojStop As Boolean = False
        Dim driverOper As DriverOperations
        Dim driverParam As Integer
        Dim wys180Param As Boolean = False
        Dim wysRequiredPos As Boolean = False
        Dim state As States = m_State

        ' A step's time has run out. When stopping between steps or at the target, StopEngine is
        ' sent and the pass waits for the driver; otherwise the motor keeps running and the pass
        ' goes straight on to the next step.
        If WyslijStart = False AndAlso state = States.Rotating Then
            state = States.WaitingForStop
            If m_StopBeetweenSteps OrElse m_NewPosition = Me.RequiredPosition Then
                driverOper = DriverOperations.StopEngine
                driverParam = 0
                wysRequiredPos = True
                ProbojStop = True
                WyslijStart = True
            End If
        End If

        ' Step finished: the position advances to the track the step was heading for, and the end
        ' time starts the pause before the next step.
        If WyslijStart = False AndAlso state = States.WaitingForStop Then
            m_EndOfLastMovingTime = DateTime.Now 'remember end of moving
            m_State = States.Idle
            state = States.Idle
            CurrentPosition = m_NewPosition 'after turning turntable on next extactly track
            Me.Redraw()
        End If

        ' Nothing is left to do once the target is reached; otherwise the pass waits by timer
        ' until BetweenStepTimeSec has passed since the last step, if it hasn't already.
        If WyslijStart = False AndAlso state = States.Idle Then
            If Me.RequiredPosition = Me.CurrentPosition Then
                WyslijStart = True
            Else
                state = States.WaitingBetween
                timeEnd = m_EndOfLastMovingTime.AddSeconds(Me.BetweenStepTimeSec)
                If timeEnd > DateTime.Now Then
                    NewTimer = True
                    WyslijStart = True 'wait between steps
                End If
            End If
        End If

        'Calculate actual direction
        If WyslijStart = False AndAlso state = States.WaitingBetween Then
            ' The target may have been set back to the current position during the pause, for
            ' example by StopTurn; the run then ends.
            If Me.RequiredPosition = Me.CurrentPosition Then
                WyslijStart = True
                state = States.Idle
            Else
                ' Direction 1 means increasing position numbers. A transfer table moves toward the
                ' target. A turntable keeps its last direction when KeepTurnDirection is set,
                ' otherwise takes the shorter way, upward on a tie. Example with 24 tracks,
                ' current 2, target 5: 3 steps upward against 21 downward, so 1.
                If Me.IsTransferTable Then
                    If Me.RequiredPosition > Me.CurrentPosition Then
                        driverParam = 1
                    Else
                        driverParam = 0
                    End If
                Else
                    If Me.KeepTurnDirection AndAlso m_LastDirection >= 0 Then
                        driverParam = m_LastDirection
                    Else
                        If calcdistance(Me.RequiredPosition, Me.CurrentPosition) >= calcdistance(Me.CurrentPosition, Me.RequiredPosition) Then
                            driverParam = 1
                        Else
                            driverParam = 0
                        End If
                    End If
                End If
                m_LastDirection = driverParam

                ' One step only; a turntable wraps, for example from 23 upward to 0 with 24
                ' tracks.
                If driverParam <> 0 Then
                    m_NewPosition = CurrentPosition + 1
                    If m_NewPosition >= Tracks_Count Then
                        m_NewPosition -= Tracks_Count
                    End If
                Else
                    m_NewPosition = CurrentPosition - 1
                    If m_NewPosition < 0 Then
                        m_NewPosition += Tracks_Count
                    End If
                End If

                'setup driver option
                If m_SendReqPosToDriver Then
                    ' The target goes to the driver only when a new request arrived since the
                    ' previous pass, together with the 180 flag when the target lies exactly
                    ' opposite the current position.
                    wysRequiredPos = True
                    If (Me.RequiredPosition + Tracks_Count \ 2) Mod Tracks_Count = Me.CurrentPosition Then wys180Param = True
                End If
                m_Send180TurnToDriver = False '180 turn already send

                ' StartEngine is sent and the pass waits for the driver's completion, which
                ' arrives in EOJ_Callback.
                state = States.WaitingForStart
                driverOper = DriverOperations.StartEngine
                ProbojStop = True
                WyslijStart = True
                'No exit, input wait for change direction finish, next step will exit
            End If
        End If

        ' The driver has started; the step now runs for OneStepTimeSec.
        If WyslijStart = False AndAlso state = States.WaitingForStart Then
            state = States.Rotating
            timeEnd = DateTime.Now.AddSeconds(Me.OneStepTimeSec)
            NewTimer = True
            WyslijStart = True
        End If

        m_State = state

        ' A new TimerWpis is created for each wait, with the StopOnPowerOffOrDisconnect flag; its
        ' expiry reaches Timer_Timeout.
        If NewTimer Then
            m_Timer = New Timer.TimerWpis(Timer.TimerWpis.FlagList.StopOnPowerOffOrDisconnect)
            AddHandler m_Timer.MinalCzas, AddressOf Timer_Timeout
            Engine.Timer.Dodaj(m_Timer, timeEnd)
        End If
        If ProbojStop Then
            ' The driver's completion is routed through the engine's synchronisation context to
            ' EOJ_Callback, which continues the machine.
            CallDriver(driverOper, driverParam, wysRequiredPos, wys180Param, New EndOfJobCallback(AddressOf EOJ_Callback, Engine.SynchContx))
        End If
        ' Cleared at the end of every pass, whether or not this pass handed the target to the
        ' driver.
        m_SendReqPosToDriver = False

        ' Run finished: the direction memory is dropped and every waiting callback is called once,
        ' from the swapped-out list.
        If state = States.Idle Then
            'last direction is unknown now
            m_LastDirection = -1

            'end        
            Dim oldListOfCallbacks As List(Of EndOfJobCallback) = m_ListOfEOF
            m_ListOfEOF = New List(Of EndOfJobCallback)()

            For Each t As EndOfJobCallback In oldListOfCallbacks
                t.CallCallback()
            Next
        End If
    End Sub

    ''' <summary>
    ''' Continues the machine after a wait. If the timer reports an exception the run is abandoned:
    ''' the target snaps back to the current position, the state returns to Idle and each waiting
    ''' callback gets the exception.
    ''' </summary>
    Private Sub Timer_Timeout(ByVal param As Timer.TimerWpis, ByVal WasException As Exception)
        m_Timer = Nothing

        If WasException IsNot Nothing Then
            'Application error; create error message
            m_RequiredPosition = Me.CurrentPosition
            m_State = States.Idle
            m_LastDirection = -1

            Dim oldListOfCallbacks As List(Of EndOfJobCallback) = m_ListOfEOF
            m_ListOfEOF = New List(Of EndOfJobCallback)()

            For Each t As EndOfJobCallback In oldListOfCallbacks
                t.CallCallback(WasException)
            Next
            Return
        End If

        NextOperation()
    End Sub


    ''' <summary>
    ''' Driver completion: on error the exception is logged and the run abandoned as for a failed
    ''' timer; otherwise the machine continues from the state it was waiting in.
    ''' </summary>
    Private Sub EOJ_Callback(ByVal RetParam As Object, ByVal arg As EndOfJobCallback)
        If arg.WasException IsNot Nothing Then
            'Error - create error message and exit
            Engine.Log_Exception(arg.WasException, "Turntable driver")

            m_RequiredPosition = Me.CurrentPosition
            m_State = States.Idle
            m_LastDirection = -1

            Dim oldListOfCallbacks As List(Of EndOfJobCallback) = m_ListOfEOF
            m_ListOfEOF = New List(Of EndOfJobCallback)()

            For Each t As EndOfJobCallback In oldListOfCallbacks
                t.CallCallback(arg.WasException)
            Next
            Return
        End If

        NextOperation()
    End Sub


#Region "Driver"

    ''' <summary>
    ''' Steps needed going upward from a to b round the ring, 0..Tracks_Count-1 for in-range inputs.
    ''' Example with 24 tracks: from 20 to 2 is 2 + 24 - 20 = 6, from 2 to 20 is 18.
    ''' </summary>
    Private Function calcdistance(ByVal a As Integer, ByVal b As Integer) As Integer
        If b < a Then b += Tracks_Count
        Return b - a
    End Function

    ''' <summary>
    ''' Set by Turn180 and cleared whenever NextOperation starts a step; the 180 flag handed to the
    ''' driver is computed there from the positions.
    ''' </summary>
    Friend m_Send180TurnToDriver As Boolean 'send to driver infromation to execute 180 turn operation
    Private m_SendReqPosToDriver As Boolean 'send to driver information about requied position


#Region "Driver Entry Points"
    ''' <summary>
    ''' Without hardware, start and stop complete at once, so the state machine runs on its timers
    ''' alone; CanDoIndexing does nothing.
    ''' </summary>
    Private Function DriverEntry_NoDriver(ByVal oper As DriverOperations, ByVal Param As Integer, ByVal eoj As EndOfJobCallback) As Integer
        Select Case oper
            Case DriverOperations.CanDoIndexing

            Case DriverOperations.StartEngine, DriverOperations.StopEngine
                If eoj IsNot Nothing Then eoj.CallCallback()
        End Select
        Return 0
    End Function

    ''' <summary>
    ''' Drives DCC binds. SendReqPosition arrives as an Integer in which any nonzero value means
    ''' yes. Each state change is given a callback obtained from c, which was built around eoj, and
    ''' CallCallbackIfRequired is called once all changes are issued.
    ''' </summary>
    Private Function DriverEntry_Standard(ByVal oper As DriverOperations, ByVal Param As Integer, ByVal SendReqPosition As Integer, ByVal Send180Turn As Boolean, ByVal eoj As EndOfJobCallback) As Integer
        If SendReqPosition Then
            ' Target positions map to bind types 100 + position, so only 0..199 fit the bind
            ' range; larger targets throw.
            If Me.RequiredPosition < 0 OrElse Me.RequiredPosition + 100 > BindTypes.RequiredPosition_Last Then Throw New ArgumentException("Wrong value of RequiredPosition: " & Me.RequiredPosition)
        End If
        Select Case oper
            Case DriverOperations.StartEngine
                ' Start order: direction output on (ForwardDirection when Param is nonzero,
                ' BackwardDirection otherwise), an on-off pulse on Turn180 binds if requested, an
                ' on-off pulse on the bind for the target position, then RunMotor on.
                Dim c As New EndOfJobCallbackMulti(eoj)

                'Forward/Backward direction
                For Each a As WiezSystemAPulpit In BindList
                    If Param AndAlso a.BindType = BindTypes.ForwardDirection Then
                        a.ElementSystemu.ZmianaStanu(1, False, a, Me, False, c.GetNewCallback())
                    End If
                Next a
                For Each a As WiezSystemAPulpit In BindList
                    If Param = 0 AndAlso a.BindType = BindTypes.BackwardDirection Then
                        a.ElementSystemu.ZmianaStanu(1, False, a, Me, False, c.GetNewCallback())
                    End If
                Next

                'Turn 180
                If Send180Turn Then
                    For Each a As WiezSystemAPulpit In BindList
                        If a.BindType = BindTypes.Turn180 Then
                            a.ElementSystemu.ZmianaStanu(1, False, a, Me, False, c.GetNewCallback())
                            a.ElementSystemu.ZmianaStanu(0, False, a, Me, False, c.GetNewCallback())
                            ' When a Turn180 bind exists, its pulse replaces the target pulse.
                            SendReqPosition = 0 'reset sendreqposition
                        End If
                    Next
                End If

                'RequiredPosition
                If SendReqPosition Then
                    ' Example: target position 7 pulses binds of type 107.
                    Dim t As Integer = BindTypes.RequiredPosition + Me.RequiredPosition
                    For Each a As WiezSystemAPulpit In BindList
                        If a.BindType = t Then
                            a.ElementSystemu.ZmianaStanu(1, False, a, Me, False, c.GetNewCallback())
                            a.ElementSystemu.ZmianaStanu(0, False, a, Me, False, c.GetNewCallback())
                        End If
                    Next
                End If

                'RunMotor
                For Each a As WiezSystemAPulpit In BindList
                    If a.BindType = BindTypes.RunMotor Then
                        a.ElementSystemu.ZmianaStanu(1, False, a, Me, False, c.GetNewCallback())
                    End If
                Next


                c.CallCallbackIfRequired()
                Return 0

            ' Stopping switches RunMotor and both direction outputs off, then pulses the target
            ' bind again if requested.
            Case DriverOperations.StopEngine
                Dim c As New EndOfJobCallbackMulti(eoj)

                'Forward/backward direction
                For Each a As WiezSystemAPulpit In BindList
                    Select Case a.BindType
                        Case BindTypes.RunMotor, BindTypes.ForwardDirection, BindTypes.BackwardDirection
                            a.ElementSystemu.ZmianaStanu(0, False, a, Me, False, c.GetNewCallback())
                    End Select
                Next

                'RequiredPosition
                If SendReqPosition Then
                    Dim t As Integer = BindTypes.RequiredPosition + Me.RequiredPosition
                    For Each a As WiezSystemAPulpit In BindList
                        If a.BindType = t Then
                            a.ElementSystemu.ZmianaStanu(1, False, a, Me, False, c.GetNewCallback())
                            a.ElementSystemu.ZmianaStanu(0, False, a, Me, False, c.GetNewCallback())
                        End If
                    Next
                End If

                c.CallCallbackIfRequired()
                Return 0

            Case DriverOperations.CanDoIndexing
                Return 0
        End Select
        Return 0
    End Function

    ''' <summary>
    ''' Uses the assigned Train's decoder as the motor: StartEngine sets the direction from Param
    ''' and the speed from Train's default property for that direction, then sends both; StopEngine
    ''' sets speed 0. eoj is handed to SendLocChanges.
    ''' </summary>
    Private Function DriverEntry_TrainDecoder(ByVal oper As DriverOperations, ByVal Param As Integer, ByVal eoj As EndOfJobCallback) As Integer
        If Me.Train Is Nothing Then Throw New ApplicationException(My.Resources.TurnTable_NoTrain)
        Select Case oper
            Case DriverOperations.StartEngine
                Train.Update(True, False, Nothing, Nothing)
                Train.DriveForward = (Param <> 0)
                Train.Speed = Train(Train.DriveForward)
                Train.SendLocChanges(Train.SendChanges_Flags.Direction Or Train.SendChanges_Flags.Speed, eoj, Nothing)
                Return 0

            Case DriverOperations.StopEngine
                Train.Update(True, False, Nothing, Nothing)
                Train.Speed = 0
                Train.SendLocChanges(Train.SendChanges_Flags.Speed, eoj, Nothing)
                Return 0
            Case DriverOperations.CanDoIndexing
                Return 0
        End Select
        Return 0
    End Function

    ''' <summary>
    ''' Every bind type of this element, including the range 100..299 for target positions, is a
    ''' DekoderUrzadzen item; anything else throws. Example: 105 matches none of the named cases and
    ''' is accepted by the range test.
    ''' </summary>
    Public Overrides Function GetDccItemType(ByVal NrPodelementu As Integer, ByVal RodzajWiezi As Integer) As SystemBaza.DccItemTypes
        Dim vBindTypes = CType(RodzajWiezi, Turntable.BindTypes)
        Select Case vBindTypes
            Case BindTypes.RequiredPosition, BindTypes.RunMotor, _
                    BindTypes.BackwardDirection, BindTypes.ForwardDirection, _
                    BindTypes.Turn180
                Return SystemBaza.DccItemTypes.DekoderUrzadzen
        End Select
        If RodzajWiezi >= BindTypes.RequiredPosition AndAlso RodzajWiezi <= BindTypes.RequiredPosition_Last Then
            Return SystemBaza.DccItemTypes.DekoderUrzadzen
        Else
            Throw New ApplicationException("Internal error: Unknown bind type")
        End If
    End Function

#End Region

    ''' <summary>
    ''' Looks the name up in GetListOfBindNames; a bind type not in that list yields "???".
    ''' </summary>
    Public Overrides Function GetBindName(ByVal w As WiezSystemAPulpit) As String
        Dim lst As List(Of BindNameWithType) = GetListOfBindNames()
        For Each info As BindNameWithType In lst
            If info.BindType = w.BindType Then Return info.Name
        Next
        Return "???"
    End Function


    ''' <summary>
    ''' Lists the four fixed binds and one target-position bind per track, named by one-based
    ''' number. Numbers at or beyond Tracks_Count are listed only if a bind already uses them, so
    ''' existing binds keep a name after the track count shrinks. Example with 24 tracks: 100..123
    ''' appear as 1..24, and 130 appears as 31 only while bound.
    ''' </summary>
    Public Overrides Function GetListOfBindNames() As List(Of BindNameWithType)
        Dim lst As New List(Of BindNameWithType)()
        lst.Add(New BindNameWithType(BindTypes.RunMotor, My.Resources.TurnTable_Dcc_RunMotor))
        lst.Add(New BindNameWithType(BindTypes.ForwardDirection, My.Resources.TurnTable_Dcc_ForwardDirection))
        lst.Add(New BindNameWithType(BindTypes.BackwardDirection, My.Resources.TurnTable_Dcc_BackwardDirection))
        lst.Add(New BindNameWithType(BindTypes.Turn180, My.Resources.TurnTable_Dcc_Turn180))

        For i As Integer = BindTypes.RequiredPosition To BindTypes.RequiredPosition_Last
            Dim nr As Integer = i - BindTypes.RequiredPosition
            Dim exist As Boolean = False
            If nr < Me.Tracks_Count Then
                exist = True
            Else
                For Each w As WiezSystemAPulpit In Me.BindList
                    If w.BindType = i Then
                        exist = True
                        Exit For
                    End If
                Next
            End If
            If exist Then lst.Add(New BindNameWithType(i, CStr(nr + 1)))
        Next
        Return lst
    End Function



    ''' <summary>
    ''' Dispatches on DriverType; a stored value that matches no member throws.
    ''' </summary>
    Private Function CallDriver(ByVal oper As DriverOperations, ByVal param As Integer, ByVal SendReqPosition As Boolean, ByVal Send180Turn As Boolean, ByVal eoj As EndOfJobCallback) As Integer
        Select Case Me.DriverType
            Case DriverTypes.NoDriver
                Return DriverEntry_NoDriver(oper, param, eoj)
            Case DriverTypes.GeneralDriver
                ' CInt of True is -1, which DriverEntry_Standard tests as nonzero.
                Return DriverEntry_Standard(oper, param, CInt(SendReqPosition), Send180Turn, eoj)
            Case DriverTypes.TrainDecoder
                Return DriverEntry_TrainDecoder(oper, param, eoj)
        End Select
        Throw New ApplicationException("Unknown Driver type: " & CStr(DriverType))
    End Function
#End Region

#End Region

End Class
