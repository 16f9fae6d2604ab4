' Persists a Block in three ways: a versioned binary form through ISerializable, an XML
' description of its configuration, and an XML snapshot of its runtime state, plus a few small
' queries. GetObjectData writes every key unconditionally and stamps the current Block.VERSION.
' The deserialization constructor reads the Wersja key first and reads only the keys whose version
' gate it meets, supplying defaults or leaving fields as they are for the rest. SaveToXML writes
' most attributes only when they hold non-default values. SaveToXML_State and LoadFromXML_State
' form a pair in which saved auto-runs and trains are looked up again in Engine's lists, so those
' lists must already be filled when block state is restored.
Imports System.ComponentModel
Imports System.Xml
Imports Lorlenix.Common.CydaRio

Partial Public Class Block
    Implements System.Runtime.Serialization.ISerializable

#Region "Konstruktory i dekonstruktory"

    ''' <summary>
    ''' Deserialization constructor called by the formatter. Each If block matches one stream
    ''' version: a key is read only when Wersja is at least the version that introduced it, so an
    ''' older stream is never asked for a key it lacks, which would throw a SerializationException.
    ''' Fields whose block has no Else branch keep their values from construction when the stream is
    ''' older.
    ''' </summary>
    Protected Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
        ' Read first because every later step is gated on it. GetObjectData writes it last, which
        ' does no harm because SerializationInfo looks values up by name, not by position.
        Dim Wersja As Integer = info.GetInt32("Wersja")

        ' Engine, Nazwa and Elementy carry no gate, so even the oldest accepted stream must hold
        ' them. m_Engine is set before anything else because every WFEvent_List created below
        ' takes it as an argument.
        m_Engine = DirectCast(info.GetValue("Engine", GetType(DccEngine)), DccEngine)
        m_Name = info.GetString("Nazwa")
        m_Cells = DirectCast(info.GetValue("Elementy", GetType(System.Collections.ArrayList)), System.Collections.ArrayList)
        ' Wiezi and RodzajDCC arrived together in version 3; a version 1 or 2 stream leaves both
        ' fields untouched.
        If Wersja >= 3 Then
            m_WieziDoElementowSystemow = DirectCast(info.GetValue("Wiezi", GetType(System.Collections.ArrayList)), System.Collections.ArrayList)
            m_DCCType = CType(info.GetInt32("RodzajDCC"), RodzajeDCC)
        End If

        If Wersja >= 4 Then
            m_DistanceToStop(0) = info.GetSingle("Dlugosc0")
            m_DistanceToStop(1) = info.GetSingle("Dlugosc1")

            m_SpeedAfterStart = info.GetInt32("Predkosc_Start")
            m_SpeedOnPassingBy = info.GetInt32("Predkosc_Przejazd")
            m_SpeedBeforeStop = info.GetInt32("Predkosc_Stop")
        End If

        If Wersja >= 5 Then
            m_DistanceBeforeBreaking(0) = info.GetSingle("OdlegloscPrzedZwolnieniem0")
            m_DistanceBeforeBreaking(1) = info.GetSingle("OdlegloscPrzedZwolnieniem1")
        End If

        If Wersja >= 6 Then
            m_AutoRun_Blocks = DirectCast(info.GetValue("AutoPrzejazdy_Bloki", GetType(System.Collections.ArrayList)), System.Collections.ArrayList)
        End If

        If Wersja >= 7 Then
            m_DontStopOnEnd(0) = info.GetBoolean("NieZatrzymujRuchuNormalnego0")
            m_DontStopOnEnd(1) = info.GetBoolean("NieZatrzymujRuchuNormalnego1")
        End If

        ' From version 8 the stream holds the event owner list and the first four event lists.
        ' EventList must be settled before any event list, because each newly made list is given
        ' it as its owner.
        If Wersja >= 8 Then
            '' Event_BeforeStartOnBlock Event_AfterStartOnBlock  Event_OnBlockEnter  Event_AfterStopOnBlock 

            EventList = DirectCast(info.GetValue("EventList", GetType(WFEventOwner_List)), WFEventOwner_List)
            ' A stream can hold Nothing here; making a new owner list keeps EventList non-null for
            ' every list created below, including those in the version 10, 16 and 20 blocks.
            If EventList Is Nothing Then
                EventList = New WFEventOwner_List(Me)
            End If

            ' Same pattern for every event list in this constructor: a Nothing entry is replaced
            ' by an empty list tied to m_Engine and EventList, while a stored list has
            ' EventTypeName reset from My.Resources, so the name shown comes from the running
            ' build's resources rather than from the stream.
            Event_BeforeStartOnBlock = DirectCast(info.GetValue("Event_BeforeStartOnBlock", GetType(WFEvent_List)), WFEvent_List)
            If Event_BeforeStartOnBlock Is Nothing Then
                Event_BeforeStartOnBlock = New WFEvent_List(m_Engine, EventList, My.Resources.PlanszaBlok_Event_BeforeStartOnBlock_Name)
            Else
                Event_BeforeStartOnBlock.EventTypeName = My.Resources.PlanszaBlok_Event_BeforeStartOnBlock_Name
            End If

            Event_AfterStartOnBlock = DirectCast(info.GetValue("Event_AfterStartOnBlock", GetType(WFEvent_List)), WFEvent_List)
            If Event_AfterStartOnBlock Is Nothing Then
                Event_AfterStartOnBlock = New WFEvent_List(m_Engine, EventList, My.Resources.PlanszaBlok_Event_AfterStartOnBlock_Name)
            Else
                Event_AfterStartOnBlock.EventTypeName = My.Resources.PlanszaBlok_Event_AfterStartOnBlock_Name
            End If

            Event_OnBlockEnter = DirectCast(info.GetValue("Event_OnBlockEnter", GetType(WFEvent_List)), WFEvent_List)
            If Event_OnBlockEnter Is Nothing Then
                Event_OnBlockEnter = New WFEvent_List(m_Engine, EventList, My.Resources.PlanszaBlok_Event_OnBlockEnter_Name)
            Else
                Event_OnBlockEnter.EventTypeName = My.Resources.PlanszaBlok_Event_OnBlockEnter_Name
            End If

            Event_AfterStopOnBlock = DirectCast(info.GetValue("Event_AfterStopOnBlock", GetType(WFEvent_List)), WFEvent_List)
            If Event_AfterStopOnBlock Is Nothing Then
                Event_AfterStopOnBlock = New WFEvent_List(m_Engine, EventList, My.Resources.PlanszaBlok_Event_AfterStopOnBlock_Name)
            Else
                Event_AfterStopOnBlock.EventTypeName = My.Resources.PlanszaBlok_Event_AfterStopOnBlock_Name
            End If
        Else
            ' Wersje poprzednie - zainicjuj Empyt
            EventList = New WFEventOwner_List(Me)

            ' All four empty lists share the one owner list created just above.
            Event_BeforeStartOnBlock = New WFEvent_List(m_Engine, EventList, My.Resources.PlanszaBlok_Event_BeforeStartOnBlock_Name)
            Event_AfterStartOnBlock = New WFEvent_List(m_Engine, EventList, My.Resources.PlanszaBlok_Event_AfterStartOnBlock_Name)
            Event_OnBlockEnter = New WFEvent_List(m_Engine, EventList, My.Resources.PlanszaBlok_Event_OnBlockEnter_Name)
            Event_AfterStopOnBlock = New WFEvent_List(m_Engine, EventList, My.Resources.PlanszaBlok_Event_AfterStopOnBlock_Name)
        End If

        If Wersja >= 9 Then
            m_TrainStartDelay_Min = info.GetInt32("TrainStartDelay_Min")
            m_TrainStartDelay_Max = info.GetInt32("TrainStartDelay_Max")
        End If

        If Wersja >= 10 Then
            ' Event_OnBlockPass ends up non-null for every version: read and renamed from version
            ' 10 on, otherwise created empty.
            Event_OnBlockPass = DirectCast(info.GetValue("Event_OnBlockPass", GetType(WFEvent_List)), WFEvent_List)
            If Event_OnBlockPass Is Nothing Then
                Event_OnBlockPass = New WFEvent_List(m_Engine, EventList, My.Resources.PlanszaBlok_Event_OnBlockPass_Name)
            Else
                Event_OnBlockPass.EventTypeName = My.Resources.PlanszaBlok_Event_OnBlockPass_Name
            End If
        Else
            Event_OnBlockPass = New WFEvent_List(m_Engine, EventList, My.Resources.PlanszaBlok_Event_OnBlockPass_Name)
        End If

        If Wersja >= 11 Then
            m_AskUserToBindNewTrain = info.GetBoolean("AskUserToBindNewTrain")
            m_AutoUnBindTrainOnLeaveBlock_Direction = CType(info.GetInt32("AutoUnBindTrainOnLeaveBlock_Direction"), BlockEnds)
        End If

        If Wersja >= 12 Then
            m_SignalRedDelay_Min = info.GetInt32("SignalRedDelay_Min")
            m_SignalRedDelay_Max = info.GetInt32("SignalRedDelay_Max")
        End If

        If Wersja >= 13 Then
            m_SpeedAfterStart_ToLeftBottomEnd = info.GetInt32("Predkosc_Start2")
            m_SpeedOnPassingBy_ToLeftBottomEnd = info.GetInt32("Predkosc_Przejazd2")
            m_SpeedBeforeStop_ToLeftBottomEnd = info.GetInt32("Predkosc_Stop2")
        Else
            ' Streams before version 13 held one speed set for both directions, so those values
            ' are copied into the ToLeftBottomEnd fields. Example: a version 12 stream with
            ' Predkosc_Start 40 leaves both m_SpeedAfterStart and
            ' m_SpeedAfterStart_ToLeftBottomEnd at 40.
            m_SpeedAfterStart_ToLeftBottomEnd = m_SpeedAfterStart
            m_SpeedOnPassingBy_ToLeftBottomEnd = m_SpeedOnPassingBy
            m_SpeedBeforeStop_ToLeftBottomEnd = m_SpeedBeforeStop
        End If

        If Wersja >= 14 Then
            m_SpeedAfterStart_LimitType = CType(info.GetInt32("SpeedAfterStart_LimitType"), SpeedLimitTypes)
            m_SpeedAfterStart_ToLeftBottomEnd_LimitType = CType(info.GetInt32("SpeedAfterStart_ToLeftBottomEnd_LimitType"), SpeedLimitTypes)
            m_SpeedOnPassingBy_LimitType = CType(info.GetInt32("SpeedOnPassingBy_LimitType"), SpeedLimitTypes)
            m_SpeedOnPassingBy_ToLeftBottomEnd_LimitType = CType(info.GetInt32("SpeedOnPassingBy_ToLeftBottomEnd_LimitType"), SpeedLimitTypes)
        Else
            ' Streams before version 14 carry no limit types, so all four are set to ExactlySpeed.
            ' The stop speeds have no limit type here.
            m_SpeedAfterStart_LimitType = SpeedLimitTypes.ExactlySpeed
            m_SpeedAfterStart_ToLeftBottomEnd_LimitType = SpeedLimitTypes.ExactlySpeed
            m_SpeedOnPassingBy_LimitType = SpeedLimitTypes.ExactlySpeed
            m_SpeedOnPassingBy_ToLeftBottomEnd_LimitType = SpeedLimitTypes.ExactlySpeed
        End If

        If Wersja >= 15 Then
            ' GetObjectData writes -1 when the nullable value is empty, and any negative number
            ' read back becomes Nothing. Example: an unset value is written as -1 and restored as
            ' Nothing, while 250 comes back as 250.
            Dim Tmp As Integer = info.GetInt32("FeedbackMinTimeMs")
            If (Tmp < 0) Then
                m_FeedbackMinTimeMs = Nothing
            Else
                m_FeedbackMinTimeMs = Tmp
            End If
        End If

        If Wersja >= 16 Then
            Event_BeforeBlockEnter = DirectCast(info.GetValue("Event_BeforeBlockEnter", GetType(WFEvent_List)), WFEvent_List)
            If Event_BeforeBlockEnter Is Nothing Then
                Event_BeforeBlockEnter = New WFEvent_List(m_Engine, EventList, My.Resources.PlanszaBlok_Event_BeforeBlockEnter_Name)
            Else
                Event_BeforeBlockEnter.EventTypeName = My.Resources.PlanszaBlok_Event_BeforeBlockEnter_Name
            End If
        Else
            Event_BeforeBlockEnter = New WFEvent_List(m_Engine, EventList, My.Resources.PlanszaBlok_Event_BeforeBlockEnter_Name)
        End If

        If Wersja >= 17 Then
            ' Older streams leave _TimeTableBlocks as it is. GetObjectData writes through the
            ' TimeTableBlocks property rather than this field.
            _TimeTableBlocks = DirectCast(info.GetValue("TimeTableBlocks", GetType(Block_TimeTableBlock_List)), Block_TimeTableBlock_List)
        End If

        If Wersja >= 19 Then
            m_SignalSetDelay_Min = info.GetInt32("SignalSetDelay_Min")
            m_SignalSetDelay_Max = info.GetInt32("SignalSetDelay_Max")
        End If

        ' The feedback lists were added in version 20, so older streams get fresh empty ones instead.
        If Wersja >= 20 Then
            Event_OnFeedbackOn = DirectCast(info.GetValue("Event_OnFeedbackOn", GetType(WFEvent_List)), WFEvent_List)
            If Event_OnFeedbackOn Is Nothing Then
                Event_OnFeedbackOn = New WFEvent_List(m_Engine, EventList, My.Resources.PlanszaBlok_Event_OnFeedbackOn_Name)
            Else
                Event_OnFeedbackOn.EventTypeName = My.Resources.PlanszaBlok_Event_OnFeedbackOn_Name
            End If

            Event_OnFeedbackOff = DirectCast(info.GetValue("Event_OnFeedbackOff", GetType(WFEvent_List)), WFEvent_List)
            If Event_OnFeedbackOff Is Nothing Then
                Event_OnFeedbackOff = New WFEvent_List(m_Engine, EventList, My.Resources.PlanszaBlok_Event_OnFeedbackOff_Name)
            Else
                Event_OnFeedbackOff.EventTypeName = My.Resources.PlanszaBlok_Event_OnFeedbackOff_Name
            End If
        Else
            Event_OnFeedbackOn = New WFEvent_List(m_Engine, EventList, My.Resources.PlanszaBlok_Event_OnFeedbackOn_Name)
            Event_OnFeedbackOff = New WFEvent_List(m_Engine, EventList, My.Resources.PlanszaBlok_Event_OnFeedbackOff_Name)
        End If

    End Sub

    ''' <summary>
    ''' Writes every field under a fixed key whatever its value. The constructor above finds values
    ''' by these exact names, so renaming a key on one side breaks loading of existing streams, and
    ''' a new key needs both a higher Block.VERSION and a matching gated read. The attribute demands
    ''' SerializationFormatter permission from callers under code access security.
    ''' </summary>
    <System.Security.Permissions.SecurityPermission(System.Security.Permissions.SecurityAction.Demand, SerializationFormatter:=True)> _
    Public Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext) Implements System.Runtime.Serialization.ISerializable.GetObjectData

        info.AddValue("Engine", m_Engine, GetType(DccEngine))
        info.AddValue("Nazwa", m_Name)
        info.AddValue("Elementy", m_Cells)
        info.AddValue("Wiezi", m_WieziDoElementowSystemow, GetType(System.Collections.ArrayList))
        info.AddValue("RodzajDCC", CInt(m_DCCType))

        info.AddValue("Dlugosc0", m_DistanceToStop(0))
        info.AddValue("Dlugosc1", m_DistanceToStop(1))

        info.AddValue("Predkosc_Start", m_SpeedAfterStart)
        info.AddValue("Predkosc_Przejazd", m_SpeedOnPassingBy)
        info.AddValue("Predkosc_Stop", m_SpeedBeforeStop)

        info.AddValue("OdlegloscPrzedZwolnieniem0", m_DistanceBeforeBreaking(0))
        info.AddValue("OdlegloscPrzedZwolnieniem1", m_DistanceBeforeBreaking(1))

        info.AddValue("AutoPrzejazdy_Bloki", m_AutoRun_Blocks, GetType(System.Collections.ArrayList))

        info.AddValue("NieZatrzymujRuchuNormalnego0", m_DontStopOnEnd(0))
        info.AddValue("NieZatrzymujRuchuNormalnego1", m_DontStopOnEnd(1))

        info.AddValue("EventList", EventList, GetType(WFEventOwner_List))
        info.AddValue("Event_OnBlockEnter", Event_OnBlockEnter, GetType(WFEvent_List))
        info.AddValue("Event_AfterStopOnBlock", Event_AfterStopOnBlock, GetType(WFEvent_List))
        info.AddValue("Event_BeforeStartOnBlock", Event_BeforeStartOnBlock, GetType(WFEvent_List))
        info.AddValue("Event_AfterStartOnBlock", Event_AfterStartOnBlock, GetType(WFEvent_List))

        info.AddValue("TrainStartDelay_Min", Me.TrainStartDelay_Min)
        info.AddValue("TrainStartDelay_Max", Me.TrainStartDelay_Max)

        info.AddValue("Event_OnBlockPass", Event_OnBlockPass, GetType(WFEvent_List))

        info.AddValue("AskUserToBindNewTrain", Me.AskUserToBindNewTrain)
        info.AddValue("AutoUnBindTrainOnLeaveBlock_Direction", CInt(Me.AutoUnBindTrainOnLeaveBlock_Direction))

        info.AddValue("SignalRedDelay_Min", Me.SignalRedDelay_Min)
        info.AddValue("SignalRedDelay_Max", Me.SignalRedDelay_Max)

        info.AddValue("Predkosc_Start2", m_SpeedAfterStart_ToLeftBottomEnd)
        info.AddValue("Predkosc_Przejazd2", m_SpeedOnPassingBy_ToLeftBottomEnd)
        info.AddValue("Predkosc_Stop2", m_SpeedBeforeStop_ToLeftBottomEnd)

        info.AddValue("SpeedAfterStart_LimitType", CInt(m_SpeedAfterStart_LimitType))
        info.AddValue("SpeedAfterStart_ToLeftBottomEnd_LimitType", CInt(m_SpeedAfterStart_ToLeftBottomEnd_LimitType))
        info.AddValue("SpeedOnPassingBy_LimitType", CInt(m_SpeedOnPassingBy_LimitType))
        info.AddValue("SpeedOnPassingBy_ToLeftBottomEnd_LimitType", CInt(m_SpeedOnPassingBy_ToLeftBottomEnd_LimitType))

        ' GetValueOrDefault turns an empty value into -1, the marker the constructor maps back to
        ' Nothing.
        info.AddValue("FeedbackMinTimeMs", m_FeedbackMinTimeMs.GetValueOrDefault(-1))

        info.AddValue("Event_BeforeBlockEnter", Event_BeforeBlockEnter, GetType(WFEvent_List))

        info.AddValue("TimeTableBlocks", TimeTableBlocks, GetType(Block_TimeTableBlock_List))

        info.AddValue("SignalSetDelay_Min", Me.SignalSetDelay_Min)
        info.AddValue("SignalSetDelay_Max", Me.SignalSetDelay_Max)

        info.AddValue("Event_OnFeedbackOn", Event_OnFeedbackOn, GetType(WFEvent_List))
        info.AddValue("Event_OnFeedbackOff", Event_OnFeedbackOff, GetType(WFEvent_List))

        info.AddValue("Wersja", Block.VERSION)
    End Sub

#End Region

#Region "Zapis/Odczyt do/z XML"

    ''' <summary>
    ''' Writes one Block element with configuration attributes, then a Cells child holding one
    ''' CellRef entry per cell. Most attributes are written only when they differ from zero, False
    ''' or BlockEnds.Unknown, so a reader must supply those defaults for missing attributes. Values
    ''' go through XmlConvert, which gives culture-independent text, for example a dot as decimal
    ''' separator and lowercase true for booleans.
    ''' </summary>
    Public Sub SaveToXML(ByVal x As System.Xml.XmlWriter)

        x.WriteStartElement("Block")

        x.WriteAttributeString("Version", XmlConvert.ToString(Block.VERSION))
        ' Position of this block in Engine.Blocks; IndexOf gives -1 when the block is not in that
        ' list.
        x.WriteAttributeString("Index", XmlConvert.ToString(Engine.Blocks.IndexOf(Me)))
        ' EncodeName escapes characters not allowed in XML names, for example Block 1 becomes
        ' Block_x0020_1, so a reader needs XmlConvert.DecodeName to get the name back.
        x.WriteAttributeString("Name", XmlConvert.EncodeName(Name))
        x.WriteAttributeString("DCCType", XmlConvert.ToString(CType(Me.DCCType, Integer)))

        ' Suffix 0 is written from the RightTopEnd value and suffix 1 from LeftBottomEnd. The same
        ' pairing holds for DistanceBeforeBreaking and DontStopOnEnd below.
        If Me.DistanceToStop(BlockEnds.RightTopEnd) <> 0 Then x.WriteAttributeString("DistanceToStop0", XmlConvert.ToString(Me.DistanceToStop(BlockEnds.RightTopEnd)))
        If Me.DistanceToStop(BlockEnds.LeftBottomEnd) <> 0 Then x.WriteAttributeString("DistanceToStop1", XmlConvert.ToString(Me.DistanceToStop(BlockEnds.LeftBottomEnd)))

        If Me.SpeedAfterStart <> 0 Then x.WriteAttributeString("SpeedAfterStart", XmlConvert.ToString(Me.SpeedAfterStart))
        ' The limit type is compared with zero, so whichever enum member has the value 0 is never
        ' written.
        If Me.SpeedAfterStart_LimitType <> 0 Then x.WriteAttributeString("SpeedAfterStart_Type", XmlConvert.ToString(CType(Me.SpeedAfterStart_LimitType, Integer)))

        If Me.SpeedOnPassingBy <> 0 Then x.WriteAttributeString("SpeedOnPassingBy", XmlConvert.ToString(Me.SpeedOnPassingBy))
        If Me.SpeedOnPassingBy_LimitType <> 0 Then x.WriteAttributeString("SpeedOnPassingBy_Type", XmlConvert.ToString(CType(Me.SpeedOnPassingBy_LimitType, Integer)))

        If Me.SpeedBeforeStop <> 0 Then x.WriteAttributeString("SpeedBeforeStop", XmlConvert.ToString(Me.SpeedBeforeStop))

        If Me.SpeedAfterStart_ToLeftBottomEnd <> 0 Then x.WriteAttributeString("SpeedAfterStart2", XmlConvert.ToString(Me.SpeedAfterStart_ToLeftBottomEnd))
        If Me.SpeedAfterStart_ToLeftBottomEnd_LimitType <> 0 Then x.WriteAttributeString("SpeedAfterStart2_Type", XmlConvert.ToString(CType(Me.SpeedAfterStart_ToLeftBottomEnd_LimitType, Integer)))

        If Me.SpeedOnPassingBy_ToLeftBottomEnd <> 0 Then x.WriteAttributeString("SpeedOnPassingBy2", XmlConvert.ToString(Me.SpeedOnPassingBy_ToLeftBottomEnd))
        If Me.SpeedOnPassingBy_ToLeftBottomEnd_LimitType <> 0 Then x.WriteAttributeString("SpeedOnPassingBy2_Type", XmlConvert.ToString(CType(Me.SpeedOnPassingBy_ToLeftBottomEnd_LimitType, Integer)))

        If Me.SpeedBeforeStop_ToLeftBottomEnd <> 0 Then x.WriteAttributeString("SpeedBeforeStop2", XmlConvert.ToString(Me.SpeedBeforeStop_ToLeftBottomEnd))

        If Me.DistanceBeforeBreaking(BlockEnds.RightTopEnd) <> 0 Then x.WriteAttributeString("DistanceBeforeBreaking0", XmlConvert.ToString(Me.DistanceBeforeBreaking(BlockEnds.RightTopEnd)))
        If Me.DistanceBeforeBreaking(BlockEnds.LeftBottomEnd) <> 0 Then x.WriteAttributeString("DistanceBeforeBreaking1", XmlConvert.ToString(Me.DistanceBeforeBreaking(BlockEnds.LeftBottomEnd)))

        If Me.DontStopOnEnd(BlockEnds.RightTopEnd) Then x.WriteAttributeString("DontStopOnEnd0", XmlConvert.ToString(Me.DontStopOnEnd(BlockEnds.RightTopEnd)))
        If Me.DontStopOnEnd(BlockEnds.LeftBottomEnd) Then x.WriteAttributeString("DontStopOnEnd1", XmlConvert.ToString(Me.DontStopOnEnd(BlockEnds.LeftBottomEnd)))

        If Me.TrainStartDelay_Min <> 0 Then x.WriteAttributeString("TrainStartDelay_Min", XmlConvert.ToString(Me.TrainStartDelay_Min))
        If Me.TrainStartDelay_Max <> 0 Then x.WriteAttributeString("TrainStartDelay_Max", XmlConvert.ToString(Me.TrainStartDelay_Max))

        If Me.AskUserToBindNewTrain Then x.WriteAttributeString("AskUserToBindNewTrain", XmlConvert.ToString(Me.AskUserToBindNewTrain))
        ' Unknown is the default here, so only a real end produces the attribute, stored as its
        ' integer value.
        If Me.AutoUnBindTrainOnLeaveBlock_Direction <> BlockEnds.Unknown Then x.WriteAttributeString("AutoUnBindTrainOnLeaveBlock_Direction", XmlConvert.ToString(CType(Me.AutoUnBindTrainOnLeaveBlock_Direction, Integer)))

        If Me.SignalRedDelay_Min <> 0 Then
            x.WriteAttributeString("SignalRedDelay_Min", XmlConvert.ToString(Me.SignalRedDelay_Min))
        End If
        If Me.SignalRedDelay_Max <> 0 Then
            x.WriteAttributeString("SignalRedDelay_Max", XmlConvert.ToString(Me.SignalRedDelay_Max))
        End If

        If Me.SignalSetDelay_Min <> 0 Then x.WriteAttributeString("SignalSetDelay_Min", XmlConvert.ToString(Me.SignalSetDelay_Min))
        If Me.SignalSetDelay_Max <> 0 Then x.WriteAttributeString("SignalSetDelay_Max", XmlConvert.ToString(Me.SignalSetDelay_Max))

        x.WriteStartElement("Cells")
        ' For Each casts every ArrayList item to CellBase, so an item of any other type makes this
        ' loop throw InvalidCastException.
        For Each El As CellBase In m_Cells
            El.SaveToXML_CellRef(x, "CellRef")
        Next
        x.WriteEndElement() ' </Cells>

        x.WriteEndElement() ' </Block>

    End Sub

    ''' <summary>
    ''' Writes a Block element only when the block has runtime state to restore: a user busy mark,
    ''' an exclusive auto-run or a current train. Otherwise nothing is written. Unlike SaveToXML,
    ''' the name is written unencoded and numbers go through Visual Basic's implicit conversions, so
    ''' the text follows the current culture. LoadFromXML_State reads them back with matching
    ''' conversions.
    ''' </summary>
    Public Sub SaveToXML_State(ByVal x As System.Xml.XmlWriter)

        If Me.MarkedAsBusyByUser OrElse Me.ExclusiveToAutoRun IsNot Nothing OrElse Me.CurrentTrain IsNot Nothing Then

            x.WriteStartElement("Block")

            x.WriteAttributeString("Name", Name)

            ' Only 1 is ever written; the loader also accepts 0, and a missing attribute leaves
            ' the flag as it was.
            If Me.MarkedAsBusyByUser Then x.WriteAttributeString("MarkedAsBusyByUser", "1")

            If Me.ExclusiveToAutoRun IsNot Nothing Then
                x.WriteAttributeString("ExclusiveToAutoRun_Name", Me.ExclusiveToAutoRun.Nazwa)
                ' Name and index are both saved so that the loader can check that the auto-run at
                ' that index is still the same one.
                x.WriteAttributeString("ExclusiveToAutoRun_No", Engine.AutoRuns.IndexOf(Me.ExclusiveToAutoRun))
            End If

            ' Only positive temporary distances are saved, so zero or negative values are never
            ' restored.
            If DistanceToStopTmp_LeftBottomEnd > 0 Then x.WriteAttributeString("DistanceToStopTmp_LeftBottomEnd", Me.DistanceToStopTmp_LeftBottomEnd)
            If DistanceToStopTmp_RightTopEnd > 0 Then x.WriteAttributeString("DistanceToStopTmp_RightTopEnd", Me.DistanceToStopTmp_RightTopEnd)

            If Me.CurrentTrain IsNot Nothing Then
                x.WriteStartElement("Train")

                x.WriteAttributeString("Name", Me.CurrentTrain.Name)

                ' IIf returns Object, so 1 or 0 becomes the text 1 or 0, the only values the
                ' loader reacts to.
                x.WriteAttributeString("EngineDirIsRightTop", IIf(Me.CurrentEngineDirection_IsRightTop, 1, 0))

                x.WriteAttributeString("TrainHasEngineOnEnd", IIf(Me.CurrentTrainHasEngineOnEnd, 1, 0))
                x.WriteAttributeString("CurrentTrainRunningDirection", IIf(Me.CurrentTrainRunningDirection_IsToRightTop, 1, 0))

                x.WriteEndElement() ' </Train>
            End If

            x.WriteEndElement() ' </Block>
        End If

    End Sub

    ''' <summary>
    ''' Restores the state written by SaveToXML_State into this block. MoveToContent first skips
    ''' whitespace and comments and the reader must then stand on a Block element, or an
    ''' XmlException is thrown. Every attribute is optional: a missing or unrecognized value leaves
    ''' the matching property unchanged, so earlier state is kept rather than reset.
    ''' </summary>
    Public Sub LoadFromXML_State(ByVal x As System.Xml.XmlReader)
        If x.MoveToContent <> XmlNodeType.Element Then Throw New System.Xml.XmlException("Xml_InvalidNodeType")
        If x.Name <> "Block" Then Throw New System.Xml.XmlException("Xml_ElementNotFound")

        Dim a As String, i As Integer

        a = x.GetAttribute("MarkedAsBusyByUser")
        If a = "0" Then
            Me.MarkedAsBusyByUser = False
        ElseIf a = "1" Then
            Me.MarkedAsBusyByUser = True
        End If

        a = x.GetAttribute("ExclusiveToAutoRun_No")
        If Not String.IsNullOrEmpty(a) Then
            ' CInt throws on non-numeric text. The auto-run is set only when the saved index is in
            ' range and the name at that index still matches. Example: if index 2 now holds a
            ' different auto-run, the names differ and ExclusiveToAutoRun is not touched.
            i = CInt(a)
            If i >= 0 AndAlso i < Engine.AutoRuns.Count Then
                Dim ar As AutoRun = DirectCast(Engine.AutoRuns(i), AutoRun)
                If ar.Nazwa = x.GetAttribute("ExclusiveToAutoRun_Name") Then
                    Me.ExclusiveToAutoRun = ar
                End If
            End If
        End If

        a = x.GetAttribute("DistanceToStopTmp_LeftBottomEnd")
        ' CDbl parses with the current culture, matching the implicit conversion used when saving.
        If Not String.IsNullOrEmpty(a) Then Me.DistanceToStopTmp_LeftBottomEnd = CDbl(a)
        a = x.GetAttribute("DistanceToStopTmp_RightTopEnd")
        If Not String.IsNullOrEmpty(a) Then Me.DistanceToStopTmp_RightTopEnd = CDbl(a)

        ' A self-closed Block has no Train child, and Skip moves past it. In the other branch the
        ' loop stops on the Block end tag without consuming it, so the caller has to read past
        ' that tag.
        If x.IsEmptyElement Then
            x.Skip()
        Else
            ' Read steps onto the first child node. Each loop pass ends with Skip, which moves
            ' past the current node and its whole subtree, so text, comments and unknown elements
            ' are passed over too.
            x.Read()
            While x.NodeType <> XmlNodeType.EndElement
                If x.NodeType = XmlNodeType.Element AndAlso x.Name = "Train" Then
                    Dim t As Train = Nothing
                    a = x.GetAttribute("Name")
                    If Not a Is Nothing Then
                        ' Trains are matched by name with a linear search, and the first train
                        ' with that name wins. If none matches, CurrentTrain and the three
                        ' direction flags keep their values.
                        For Each tt As Train In Engine.Trains
                            If tt.Name = a Then
                                t = tt
                                Exit For
                            End If
                        Next
                        If Not t Is Nothing Then
                            Me.CurrentTrain = t

                            a = x.GetAttribute("EngineDirIsRightTop")
                            If a = "0" Then
                                Me.CurrentEngineDirection_IsRightTop = False
                            ElseIf a = "1" Then
                                Me.CurrentEngineDirection_IsRightTop = True
                            End If

                            a = x.GetAttribute("TrainHasEngineOnEnd")
                            If a = "0" Then
                                Me.CurrentTrainHasEngineOnEnd = False
                            ElseIf a = "1" Then
                                Me.CurrentTrainHasEngineOnEnd = True
                            End If

                            a = x.GetAttribute("CurrentTrainRunningDirection")
                            If a = "0" Then
                                Me.CurrentTrainRunningDirection_IsToRightTop = False
                            ElseIf a = "1" Then
                                Me.CurrentTrainRunningDirection_IsToRightTop = True
                            End If
                        End If
                    End If
                End If
                x.Skip()
            End While
        End If
    End Sub

#End Region

    Public Overrides Function ToString() As String
        ' Display text is the prefix from My.Resources followed by the block name.
        Return My.Resources.PlanszaBlok_ToString_Prefix & Name
    End Function


    <Browsable(False)> Public Function IsWithoutCells() As Boolean
        Return Cells.Count = 0
    End Function

    ''' <summary>
    ''' Clears Engine only for a block with no cells. The result tells the caller whether that
    ''' happened, and a block that has cells is left unchanged.
    ''' </summary>
    <Browsable(False)> Public Function RemoveIfWithoutCells() As Boolean
        If Me.IsWithoutCells Then
            Me.Engine = Nothing
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' This property and the next one only choose which end SensorStatus examines.
    ''' </summary>
    Public ReadOnly Property SensorRightTopStatus() As Integer
        Get
            Return SensorStatus(True)
        End Get
    End Property

    Public ReadOnly Property SensorLeftBottomStatus() As Integer
        Get
            Return SensorStatus(False)
        End Get
    End Property

    ''' <summary>
    ''' PrawyGorny True reads the Czujnik_PrawyGorny binding and False reads the Czujnik_LewyDolny binding. A binding
    ''' of BindType 1 answers for both ends, so the first matching entry in BindList decides the
    ''' result. Returns -1 when no binding matches.
    ''' </summary>
    Function SensorStatus(ByVal PrawyGorny As Boolean) As Integer
        ' Locks on the block instance, so other code that locks the same block cannot run while
        ' BindList is scanned.
        SyncLock Me
            ' Example: if BindList holds a Czujnik_LewyDolny binding whose Stan is 1, followed by
            ' a BindType 1 binding whose Stan is 0, SensorStatus(True) passes over the first and
            ' returns 0, while SensorStatus(False) returns 1.
            For Each item As WiezSystemAPulpit In BindList
                If item.BindType = 1 Then
                    ' Sensory aktywne - ignorujemy tryb jazdy obiektu

                    Return item.ElementSystemu.Stan

                ElseIf PrawyGorny Then
                    ' Sensory na koncach aktywnych
                    If item.BindType = RodzajeWiezi.Czujnik_PrawyGorny Then
                        Return item.ElementSystemu.Stan
                    End If
                Else
                    ' Sensory na koncach aktywnych
                    If item.BindType = RodzajeWiezi.Czujnik_LewyDolny Then
                        Return item.ElementSystemu.Stan
                    End If
                End If
            Next item

            Return -1
        End SyncLock
    End Function

End Class ' Block
