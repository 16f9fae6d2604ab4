' Defines a signal aspect for a Semaphore2 configuration and the list that holds these aspects.
' Each Semaphore2Signal keeps the aspect shown by this signal and the aspect expected at the next
' signal, with their speed limits, a list of lights, a slow-down speed and a blinking rate. Every
' setter that changes a value calls SetDirty, which calls Cfg.SetDirty and reports the change
' through Cfg.Signals.OnItemChanged. Signals are saved both through ISerializable, where the
' "Wersja2" number decides which later fields are read, and as XML. The list ties its items to one
' Semaphore2, refuses replace and clear, and on removal empties a signal's lights and detaches
' bound pulpit entries tagged with it.
Imports System.Security.Permissions
Imports System.Xml
Imports CydaRio

''' <summary>
''' One aspect of a semaphore, owned for its whole life by the Semaphore2Cfg given to the
''' constructor.
''' </summary>
<Serializable()> _
Public Class Semaphore2Signal
    Implements System.Runtime.Serialization.ISerializable
    Private ReadOnly m_Semaphore2Cfg As Semaphore2Cfg
    Private ReadOnly m_Lights As Semaphore2Matrix_List
    Private m_Name As String
    ''' <summary>
    ''' Kept non-negative by the setter, and stays 0 when the serialized data is older than version
    ''' 2.
    ''' </summary>
    Private m_SlowDownToSpeed As Int32
    ''' <summary>
    ''' The default of 2.0 stays when the serialized data is older than version 3, and the setter
    ''' only accepts values above zero.
    ''' </summary>
    Private m_BlinkingHz As Double = 2.0

    ''' <summary>
    ''' The speed limit below is used only when this type is SpeedLimit or none of the special types
    ''' handled in GetThisTeorSpeed.
    ''' </summary>
    Private m_ThisSignalType As ISemaphore.SemaphoreSignalTypes
    Private m_ThisSignalSpeedLimit As Int32 = 40

    ''' <summary>
    ''' Forced to DoesntMatter whenever ThisSignalType is SignalStop, through both setters.
    ''' </summary>
    Private m_NextSignalType As ISemaphore.SemaphoreSignalTypes
    Private m_NextSignalSpeedLimit As Int32 = 40

    ''' <summary>
    ''' Written under the key "Wersja2", and the deserializing constructor reads only the fields
    ''' this number covers.
    ''' </summary>
    Private Const VERSION As Int32 = 3


    Public ReadOnly Property Semaphore2() As Semaphore2
        Get
            Return m_Semaphore2Cfg.Semaphore2
        End Get
    End Property
    Public ReadOnly Property Cfg() As Semaphore2Cfg
        Get
            Return m_Semaphore2Cfg
        End Get
    End Property
    Public ReadOnly Property Lights() As Semaphore2Matrix_List
        Get
            Return m_Lights
        End Get
    End Property

    Public Property Name() As String
        Get
            Return m_Name
        End Get
        Set(ByVal value As String)
            ' Nothing and the empty string are rejected before any uniqueness check.
            If String.IsNullOrEmpty(value) Then Throw New ApplicationException("Invalide name")
            If m_Name <> value Then
                ' The old name is cleared first because MakeNameUnique checks every signal's name,
                ' including this one's. For example, a signal named "X2" renamed to "X" while
                ' another "X" exists gets back "X2" instead of "X3".
                m_Name = Nothing
                m_Name = Cfg.Signals.MakeNameUnique(value)
                SetDirty()
            End If
        End Set
    End Property
    Public Property SlowDownToSpeed() As Int32
        Get
            Return m_SlowDownToSpeed
        End Get
        Set(ByVal value As Int32)
            ' Zero is allowed, and only negative values throw.
            If value < 0 Then Throw New ArgumentException("SlowDownToSpeed")
            If value <> m_SlowDownToSpeed Then
                m_SlowDownToSpeed = value
                SetDirty()
            End If
        End Set
    End Property
    Public Property BlinkingHz() As Double
        Get
            Return m_BlinkingHz
        End Get
        Set(ByVal value As Double)
            ' Zero or a negative frequency throws.
            If value <= 0 Then Throw New ArgumentException("BlinkingHz")
            If m_BlinkingHz <> value Then
                m_BlinkingHz = value
                SetDirty()
            End If
        End Set
    End Property

    Public Property ThisSignalType() As ISemaphore.SemaphoreSignalTypes
        Get
            Return m_ThisSignalType
        End Get
        Set(ByVal Value As ISemaphore.SemaphoreSignalTypes)
            ' DoesntMatter is meaningful only for the next signal, so it is refused here.
            If Value = ISemaphore.SemaphoreSignalTypes.DoesntMatter Then Throw New ArgumentException("Can't used DoesntMatter for ThisSignalType")

            If Value <> ThisSignalType Then
                m_ThisSignalType = Value
                Call SetDirty()

                ' A stop aspect makes the next aspect irrelevant. The field is already updated, so
                ' the NextSignalType setter sees SignalStop, and it also dirties the signal.
                If Value = ISemaphore.SemaphoreSignalTypes.SignalStop AndAlso NextSignalType <> ISemaphore.SemaphoreSignalTypes.DoesntMatter Then _
                    NextSignalType = ISemaphore.SemaphoreSignalTypes.DoesntMatter
            End If
        End Set
    End Property
    Public Property ThisSignalSpeedLimit() As Int32
        Get
            Return m_ThisSignalSpeedLimit
        End Get
        Set(ByVal value As Int32)
            ' Zero is accepted, and only negative limits throw.
            If value < 0 Then Throw New ArgumentException("Speed limit can't be less than 0")

            If value <> m_ThisSignalSpeedLimit Then
                m_ThisSignalSpeedLimit = value
                Call SetDirty()
            End If
        End Set
    End Property

    Public Property NextSignalType() As ISemaphore.SemaphoreSignalTypes
        Get
            Return m_NextSignalType
        End Get
        Set(ByVal value As ISemaphore.SemaphoreSignalTypes)
            ' Coerced silently, not rejected. For example, with ThisSignalType = SignalStop,
            ' assigning SpeedLimit stores DoesntMatter.
            If ThisSignalType = ISemaphore.SemaphoreSignalTypes.SignalStop AndAlso value <> ISemaphore.SemaphoreSignalTypes.DoesntMatter Then _
                value = ISemaphore.SemaphoreSignalTypes.DoesntMatter

            If value <> m_NextSignalType Then
                m_NextSignalType = value
                Call SetDirty()
            End If
        End Set
    End Property
    Public Property NextSignalSpeedLimit() As Int32
        Get
            Return m_NextSignalSpeedLimit
        End Get
        Set(ByVal value As Int32)
            If value < 0 Then Throw New ArgumentException("Speed limit can't be less than 0")

            If value <> m_NextSignalSpeedLimit Then
                m_NextSignalSpeedLimit = value
                Call SetDirty()
            End If
        End Set
    End Property


    ''' <summary>
    ''' m_Semaphore2Cfg must be set before Add, because InsertItem compares item.Semaphore2, which
    ''' reads through this field.
    ''' </summary>
    Public Sub New(ByVal l As Semaphore2Cfg)
        m_Semaphore2Cfg = l
        ' The signal registers itself with its owner's list. The IndexOf check avoids adding it a
        ' second time.
        If l.Signals.IndexOf(Me) < 0 Then l.Signals.Add(Me)

        m_Lights = New Semaphore2Matrix_List(Me)
        ' Goes through the Name setter, so it is made unique: a second new signal becomes "?2",
        ' then "?3".
        Me.Name = "?"
    End Sub


    '-----------------------------------------
    Protected Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
        ' VB field initializers also run for this constructor, so fields skipped by the version
        ' checks keep 0 and 2.0.
        Dim wersja2 As Int32 = info.GetInt32("Wersja2")
        m_Semaphore2Cfg = DirectCast(info.GetValue("Semaphore2Cfg", GetType(Semaphore2Cfg)), Semaphore2Cfg)
        m_Lights = DirectCast(info.GetValue("Lights", GetType(Semaphore2Matrix_List)), Semaphore2Matrix_List)
        m_Name = info.GetString("Name")
        ' Enums are stored as Int32 and cast back here, which mirrors the CInt calls in
        ' GetObjectData.
        m_ThisSignalType = DirectCast(info.GetInt32("ThisSignalType"), ISemaphore.SemaphoreSignalTypes)
        m_ThisSignalSpeedLimit = info.GetInt32("ThisSignalSpeedLimit")

        m_NextSignalType = DirectCast(info.GetInt32("NextSignalType"), ISemaphore.SemaphoreSignalTypes)
        m_NextSignalSpeedLimit = info.GetInt32("NextSignalSpeedLimit")

        If wersja2 >= 2 Then m_SlowDownToSpeed = info.GetInt32("SlowDownToSpeed")
        If wersja2 >= 3 Then m_BlinkingHz = info.GetDouble("BlinkingHz")

    End Sub
    ''' <summary>
    ''' Key names must match those read by the deserializing constructor. The version is written so
    ''' that future readers can skip fields that older data lacks.
    ''' </summary>
    <SecurityPermission(SecurityAction.Demand, SerializationFormatter:=True)> _
     Public Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext) Implements System.Runtime.Serialization.ISerializable.GetObjectData

        info.AddValue("Semaphore2Cfg", m_Semaphore2Cfg, GetType(Semaphore2Cfg))
        info.AddValue("Lights", m_Lights, GetType(Semaphore2Matrix_List))
        info.AddValue("Name", m_Name)
        info.AddValue("ThisSignalType", CInt(m_ThisSignalType))
        info.AddValue("ThisSignalSpeedLimit", m_ThisSignalSpeedLimit)
        info.AddValue("NextSignalType", CInt(NextSignalType))
        info.AddValue("NextSignalSpeedLimit", m_NextSignalSpeedLimit)
        info.AddValue("SlowDownToSpeed", m_SlowDownToSpeed)
        info.AddValue("BlinkingHz", m_BlinkingHz)

        info.AddValue("Wersja2", VERSION)
    End Sub


    ''' <summary>
    ''' Goes through the public setters, so validation, name uniqueness and dirtying all apply. A
    ''' copy made inside the same list gets a suffixed name, and Lights are not copied. The source's
    ''' ThisSignalType can't be DoesntMatter, because its own setter rejects that value.
    ''' </summary>
    Public Sub CopyFrom(ByVal s As Semaphore2Signal)
        Name = s.Name
        ThisSignalType = s.ThisSignalType
        ThisSignalSpeedLimit = s.ThisSignalSpeedLimit
        NextSignalType = s.NextSignalType
        NextSignalSpeedLimit = s.NextSignalSpeedLimit
        SlowDownToSpeed = s.SlowDownToSpeed
        BlinkingHz = s.BlinkingHz
    End Sub


    ''' <summary>
    ''' Attributes first and then the child light list, which is the layout ReadFromXML expects.
    ''' </summary>
    Public Sub WriteToXML(ByVal x As XmlWriter)
        x.WriteStartElement("Signal")
        ' Written as the literal 3, matching VERSION. ReadFromXML does not read it.
        x.WriteAttributeString("Version2", XmlConvert.ToString(3))
        ' EncodeName escapes characters not allowed in XML names, such as a space becoming
        ' "_x0020_", and DecodeName on read reverses this.
        x.WriteAttributeString("Name", XmlConvert.EncodeName(Name))
        x.WriteAttributeString("ThisSignalType", XmlConvert.ToString(CInt(ThisSignalType)))
        x.WriteAttributeString("ThisSignalSpeedLimit", XmlConvert.ToString(ThisSignalSpeedLimit))

        x.WriteAttributeString("NextSignalType", XmlConvert.ToString(CInt(NextSignalType)))
        x.WriteAttributeString("NextSignalSpeedLimit", XmlConvert.ToString(NextSignalSpeedLimit))

        x.WriteAttributeString("SlowDownToSpeed", XmlConvert.ToString(SlowDownToSpeed))
        x.WriteAttributeString("BlinkingHz", XmlConvert.ToString(BlinkingHz))

        Lights.WriteToXML(x)

        x.WriteEndElement()
    End Sub
    ''' <summary>
    ''' Applies attributes to an existing signal through its setters, so a missing or empty
    ''' attribute leaves the current value. The reader ends on the closing tag, or on the element
    ''' itself if it is empty, and the caller's Skip moves past it.
    ''' </summary>
    Public Sub ReadFromXML(ByVal x As XmlReader)
        If x.MoveToContent <> XmlNodeType.Element OrElse x.Name <> "Signal" Then Throw New ApplicationException("Expected <Signal> element!")

        Dim attr As String = x.GetAttribute("Name") : If Not String.IsNullOrEmpty(attr) Then Name = CStr(XmlConvert.DecodeName(attr))
        ' Read before NextSignalType so that a loaded SignalStop coerces the next aspect. A stored
        ' DoesntMatter here makes the setter throw.
        attr = x.GetAttribute("ThisSignalType") : If Not String.IsNullOrEmpty(attr) Then ThisSignalType = CType(XmlConvert.ToInt32(attr), ISemaphore.SemaphoreSignalTypes)
        attr = x.GetAttribute("ThisSignalSpeedLimit") : If Not String.IsNullOrEmpty(attr) Then ThisSignalSpeedLimit = XmlConvert.ToInt32(attr)
        attr = x.GetAttribute("NextSignalType") : If Not String.IsNullOrEmpty(attr) Then NextSignalType = CType(CInt(XmlConvert.ToInt32(attr)), ISemaphore.SemaphoreSignalTypes)
        attr = x.GetAttribute("NextSignalSpeedLimit") : If Not String.IsNullOrEmpty(attr) Then NextSignalSpeedLimit = XmlConvert.ToInt32(attr)

        attr = x.GetAttribute("SlowDownToSpeed") : If Not String.IsNullOrEmpty(attr) Then SlowDownToSpeed = XmlConvert.ToInt32(attr)
        attr = x.GetAttribute("BlinkingHz") : If Not String.IsNullOrEmpty(attr) Then BlinkingHz = XmlConvert.ToDouble(attr)

        ' Only ListOfLights children are handled. Skip passes over other elements and text nodes
        ' until the closing tag.
        If (Not x.IsEmptyElement) Then
            ' Procitaj element
            x.ReadStartElement()

            Do While x.NodeType <> XmlNodeType.EndElement
                If x.NodeType = XmlNodeType.Element Then
                    Select Case (x.Name)

                        Case "ListOfLights"
                            Lights.ReadFromXML(x, Cfg, Me)
                    End Select
                End If

                ' Go to next element. 
                x.Skip()
            Loop
        End If

    End Sub

    ''' <summary>
    ''' Orders two signals first by the speed implied by this aspect, then by the next aspect,
    ''' returning -1, 0 or 1 through Math.Sign. For example, Stop (0) against Shunting (1) gives -1,
    ''' and two SpeedLimit 40 aspects fall through to comparing their next aspects.
    ''' </summary>
    Public Function Compare(ByVal other As Semaphore2Signal) As Int32
        Dim speeddif As Int32 = Math.Sign(Me.GetThisTeorSpeed - other.GetThisTeorSpeed)
        If speeddif <> 0 Then Return speeddif

        Return Math.Sign(Me.GetNextTeorSpeed - other.GetNextTeorSpeed)
    End Function
    ''' <summary>
    ''' Ranks the aspects as Stop 0, Shunting 1, Substitute 2, a numeric limit, and NoSpeedLimit or
    ''' DoesntMatter 1000. A limit of 0 or 1 therefore ties with Stop or Shunting.
    ''' </summary>
    Private Function GetThisTeorSpeed() As Int32
        If ThisSignalType = ISemaphore.SemaphoreSignalTypes.NoSpeedLimit _
          Or ThisSignalType = ISemaphore.SemaphoreSignalTypes.DoesntMatter Then
            Return 1000
        ElseIf ThisSignalType = ISemaphore.SemaphoreSignalTypes.Shunting Then
            Return 1
        ElseIf ThisSignalType = ISemaphore.SemaphoreSignalTypes.SignalStop Then
            Return 0
        ElseIf ThisSignalType = ISemaphore.SemaphoreSignalTypes.Substitute Then
            Return 2
        Else
            Return ThisSignalSpeedLimit
        End If
    End Function
    ''' <summary>
    ''' The same mapping as GetThisTeorSpeed, applied to the next aspect. The branch order differs,
    ''' but the results are identical.
    ''' </summary>
    Private Function GetNextTeorSpeed() As Int32
        If NextSignalType = ISemaphore.SemaphoreSignalTypes.NoSpeedLimit _
          Or NextSignalType = ISemaphore.SemaphoreSignalTypes.DoesntMatter Then
            Return 1000
        ElseIf NextSignalType = ISemaphore.SemaphoreSignalTypes.SignalStop Then
            Return 0
        ElseIf NextSignalType = ISemaphore.SemaphoreSignalTypes.Shunting Then
            Return 1
        ElseIf NextSignalType = ISemaphore.SemaphoreSignalTypes.Substitute Then
            Return 2
        Else
            Return NextSignalSpeedLimit
        End If
    End Function

    ''' <summary>
    ''' Lists that display the signal show only its name. FullName adds the aspect text.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return Name
    End Function


    ''' <summary>
    ''' Setting True assigns the type, and setting False is ignored, so the type changes only when
    ''' another flag is set True. There is no DoesntMatter flag for this aspect because the setter
    ''' would throw.
    ''' </summary>
    Public Property ThisSignalType_IsNoSpeedLimit() As Boolean
        Get
            Return ThisSignalType = ISemaphore.SemaphoreSignalTypes.NoSpeedLimit
        End Get
        Set(ByVal value As Boolean)
            If value Then ThisSignalType = ISemaphore.SemaphoreSignalTypes.NoSpeedLimit
        End Set
    End Property
    Public Property ThisSignalType_IsSubstitute() As Boolean
        Get
            Return ThisSignalType = ISemaphore.SemaphoreSignalTypes.Substitute
        End Get
        Set(ByVal value As Boolean)
            If value Then ThisSignalType = ISemaphore.SemaphoreSignalTypes.Substitute
        End Set
    End Property
    Public Property ThisSignalType_IsShunting() As Boolean
        Get
            Return ThisSignalType = ISemaphore.SemaphoreSignalTypes.Shunting
        End Get
        Set(ByVal value As Boolean)
            If value Then ThisSignalType = ISemaphore.SemaphoreSignalTypes.Shunting
        End Set
    End Property
    Public Property ThisSignalType_IsSignalStop() As Boolean
        Get
            Return ThisSignalType = ISemaphore.SemaphoreSignalTypes.SignalStop
        End Get
        Set(ByVal value As Boolean)
            If value Then ThisSignalType = ISemaphore.SemaphoreSignalTypes.SignalStop
        End Set
    End Property
    Public Property ThisSignalType_IsSpeedLimit() As Boolean
        Get
            Return ThisSignalType = ISemaphore.SemaphoreSignalTypes.SpeedLimit
        End Get
        Set(ByVal value As Boolean)
            If value Then ThisSignalType = ISemaphore.SemaphoreSignalTypes.SpeedLimit
        End Set
    End Property


    ''' <summary>
    ''' While ThisSignalType is SignalStop, setting any of these next-aspect flags to True ends up
    ''' storing DoesntMatter.
    ''' </summary>
    Public Property NextSignalType_IsDoesntMatter() As Boolean
        Get
            Return NextSignalType = ISemaphore.SemaphoreSignalTypes.DoesntMatter
        End Get
        Set(ByVal value As Boolean)
            If value Then NextSignalType = ISemaphore.SemaphoreSignalTypes.DoesntMatter
        End Set
    End Property
    Public Property NextSignalType_IsNoSpeedLimit() As Boolean
        Get
            Return NextSignalType = ISemaphore.SemaphoreSignalTypes.NoSpeedLimit
        End Get
        Set(ByVal value As Boolean)
            If value Then NextSignalType = ISemaphore.SemaphoreSignalTypes.NoSpeedLimit
        End Set
    End Property
    Public Property NextSignalType_IsShunting() As Boolean
        Get
            Return NextSignalType = ISemaphore.SemaphoreSignalTypes.Shunting
        End Get
        Set(ByVal value As Boolean)
            If value Then NextSignalType = ISemaphore.SemaphoreSignalTypes.Shunting
        End Set
    End Property
    Public Property NextSignalType_IsSignalStop() As Boolean
        Get
            Return NextSignalType = ISemaphore.SemaphoreSignalTypes.SignalStop
        End Get
        Set(ByVal value As Boolean)
            If value Then NextSignalType = ISemaphore.SemaphoreSignalTypes.SignalStop
        End Set
    End Property
    Public Property NextSignalType_IsSpeedLimit() As Boolean
        Get
            Return NextSignalType = ISemaphore.SemaphoreSignalTypes.SpeedLimit
        End Get
        Set(ByVal value As Boolean)
            If value Then NextSignalType = ISemaphore.SemaphoreSignalTypes.SpeedLimit
        End Set
    End Property


    ''' <summary>
    ''' Builds "Name (this/next)" from resource texts, or from the number for SpeedLimit. For
    ''' example, "A" with SpeedLimit 40 and next SpeedLimit 60 gives "A (40/60)", and with the next
    ''' aspect DoesntMatter it gives "A (40)".
    ''' </summary>
    Public ReadOnly Property FullName() As String
        Get
            Dim sb As New System.Text.StringBuilder
            sb.Append(Name)

            sb.Append(" (")
            Select Case ThisSignalType
                Case ISemaphore.SemaphoreSignalTypes.DoesntMatter
                    sb.Append(My.Resources.Resources.Semaphore2Speed_Speed_DoesntMatter)
                Case ISemaphore.SemaphoreSignalTypes.NoSpeedLimit
                    sb.Append(My.Resources.Resources.Semaphore2Speed_Speed_NoSpeedLimit)
                Case ISemaphore.SemaphoreSignalTypes.Shunting
                    sb.Append(My.Resources.Resources.Semaphore2Speed_Speed_Shunting)
                Case ISemaphore.SemaphoreSignalTypes.SignalStop
                    sb.Append(My.Resources.Resources.Semaphore2Speed_Speed_Stop)
                Case ISemaphore.SemaphoreSignalTypes.Substitute
                    sb.Append(My.Resources.Resources.Semaphore2Speed_Speed_Substitute)
                Case ISemaphore.SemaphoreSignalTypes.SpeedLimit
                    sb.Append(ThisSignalSpeedLimit)
            End Select

            ' The slash and the next aspect are left out entirely when the next aspect doesn't
            ' matter.
            If NextSignalType = ISemaphore.SemaphoreSignalTypes.DoesntMatter Then
                'Nic
            Else
                sb.Append("/")
                Select Case NextSignalType
                    Case ISemaphore.SemaphoreSignalTypes.DoesntMatter
                        sb.Append(My.Resources.Resources.Semaphore2Speed_Speed_DoesntMatter)
                    Case ISemaphore.SemaphoreSignalTypes.NoSpeedLimit
                        sb.Append(My.Resources.Resources.Semaphore2Speed_Speed_NoSpeedLimit)
                    Case ISemaphore.SemaphoreSignalTypes.Shunting
                        sb.Append(My.Resources.Resources.Semaphore2Speed_Speed_Shunting)
                    Case ISemaphore.SemaphoreSignalTypes.SignalStop
                        sb.Append(My.Resources.Resources.Semaphore2Speed_Speed_Stop)
                    Case ISemaphore.SemaphoreSignalTypes.Substitute
                        sb.Append(My.Resources.Resources.Semaphore2Speed_Speed_Substitute)
                    Case ISemaphore.SemaphoreSignalTypes.SpeedLimit
                        sb.Append(NextSignalSpeedLimit)
                End Select
            End If

            sb.Append(")")

            Return sb.ToString
        End Get
    End Property


    Public ReadOnly Property Engine() As DccEngine
        Get
            Return Semaphore2.Engine
        End Get
    End Property

    ''' <summary>
    ''' Two effects: the configuration is marked dirty, and the owner's Signals list reports this
    ''' item as changed.
    ''' </summary>
    Public Sub SetDirty()
        Cfg.SetDirty()
        Cfg.Signals.OnItemChanged(Me)
    End Sub
End Class

''' <summary>
''' Holds the signals of one Semaphore2Cfg. It controls insertion, removal and naming of the
''' signals.
''' </summary>
<Serializable()> _
Public Class Semaphore2Signal_List
    Inherits Util_BindingList(Of Semaphore2Signal)
    Implements System.Runtime.Serialization.ISerializable

    Private ReadOnly m_Semaphore2Cfg As Semaphore2Cfg

    Private Const VERSION As Int32 = 1


    Public ReadOnly Property Semaphore2() As Semaphore2
        Get
            Return m_Semaphore2Cfg.Semaphore2
        End Get
    End Property
    Public ReadOnly Property Cfg() As Semaphore2Cfg
        Get
            Return m_Semaphore2Cfg
        End Get
    End Property


    Friend Sub New(ByVal cfg As Semaphore2Cfg)
        ' A Nothing configuration is rejected, because every other member reads through it.
        If cfg Is Nothing Then Throw New ArgumentNullException("sem")

        m_Semaphore2Cfg = cfg
    End Sub

    '-----------------------------------------
    Protected Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)

        ' Base list contents are restored first, through LoadFrom, and then this class's own
        ' fields. GetObjectData mirrors this order with SaveTo.
        MyBase.LoadFrom(info)

        ' Read for symmetry, but no field depends on it yet.
        Dim wersja2 As Int32 = info.GetInt32("Wersja2")
        m_Semaphore2Cfg = DirectCast(info.GetValue("Semaphore2Cfg", GetType(Semaphore2Cfg)), Semaphore2Cfg)

    End Sub
    <SecurityPermission(SecurityAction.Demand, SerializationFormatter:=True)> _
Public Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext) Implements System.Runtime.Serialization.ISerializable.GetObjectData

        MyBase.SaveTo(info)

        info.AddValue("Semaphore2Cfg", m_Semaphore2Cfg, GetType(Semaphore2Cfg))

        info.AddValue("Wersja2", VERSION)
    End Sub


    Protected Overrides Sub OnAddingNew(ByVal ee As System.ComponentModel.AddingNewEventArgs)
        ' The signal constructor already adds itself to Cfg.Signals. When that is this list, the
        ' IndexOf check in InsertItem stops the later base insertion from adding it twice.
        ee.NewObject = New Semaphore2Signal(Cfg)

        MyBase.OnAddingNew(ee)
    End Sub

    Public Sub WriteToXML(ByVal x As XmlWriter)
        x.WriteStartElement("Signals")
        ' The version attribute is written but not read back by ReadFromXML.
        x.WriteAttributeString("Version2", XmlConvert.ToString(1))

        For Each s As Semaphore2Signal In Me
            s.WriteToXML(x)
        Next

        x.WriteEndElement()
    End Sub
    Public Sub ReadFromXML(ByVal x As XmlReader)
        If x.MoveToContent <> XmlNodeType.Element OrElse x.Name <> "Signals" Then Throw New ApplicationException("Expected <Signals> element!")

        If (Not x.IsEmptyElement) Then
            ' Procitaj element
            x.ReadStartElement()

            Do While x.NodeType <> XmlNodeType.EndElement
                If x.NodeType = XmlNodeType.Element Then
                    Select Case (x.Name)

                        Case "Signal"
                            ' No explicit Add is needed, because the constructor registers the
                            ' signal with Cfg.Signals. It starts as "?" and is renamed when the
                            ' Name attribute is read.
                            Dim sg As New Semaphore2Signal(Cfg)
                            sg.ReadFromXML(x)

                    End Select
                End If

                ' Go to next element. 
                x.Skip()
            Loop
        End If

    End Sub


    ''' <summary>
    ''' Clears everything that refers to the signal before the base removal. Its lights are removed
    ''' one by one from index 0, so each goes through Lights' own RemoveAt, and the current-signal
    ''' reference is cleared.
    ''' </summary>
    Protected Overrides Sub RemoveItem(ByVal index As Integer)
        Dim t As Semaphore2Signal = Me(index)

        While t.Lights.Count > 0 : t.Lights.RemoveAt(0) : End While

        If Semaphore2.CurrSignal Is t Then Semaphore2.m_CurrSignal = Nothing

        If Me.Semaphore2 IsNot Nothing Then
            ' Walks backwards so that entries leaving BindList during Odlacz don't shift entries
            ' not yet visited. DirectCast throws if any entry is not a WiezSystemAPulpit.
            For i As Int32 = t.Semaphore2.BindList.Count - 1 To 0 Step -1
                Dim v As WiezSystemAPulpit = DirectCast(t.Semaphore2.BindList.Item(i), WiezSystemAPulpit)
                If v.Tag Is t Then v.Odlacz()
            Next
        End If

        MyBase.RemoveItem(index)
        SetDirty()
    End Sub
    Protected Overrides Sub InsertItem(ByVal index As Integer, ByVal item As Semaphore2Signal)
        ' Ownership is checked by Semaphore2, not by Cfg. An item already in the list is ignored
        ' silently, without an error.
        If (item.Semaphore2 IsNot Me.Semaphore2) Then Throw New ApplicationException("Item is for other Semaphore then me!")

        If Me.IndexOf(item) < 0 Then
            MyBase.InsertItem(index, item)
            SetDirty()
        End If
    End Sub
    Public Overrides Function MoveItem(ByVal oldIndex As Integer, ByVal InsertBeforeIndex As Integer, Optional ByVal NewList As Util_BindingList(Of Semaphore2Signal) = Nothing) As Semaphore2Signal
        ' Reordering within this list is allowed, but moving into another list is not.
        If NewList IsNot Nothing Then Throw New ApplicationException("Moving to different list is not supperted!")

        Return MyBase.MoveItem(oldIndex, InsertBeforeIndex, NewList)
    End Function
    ''' <summary>
    ''' Replacing in place would skip the cleanup in RemoveItem and the ownership check in
    ''' InsertItem.
    ''' </summary>
    Protected Overrides Sub SetItem(ByVal index As Integer, ByVal item As Semaphore2Signal)
        Throw New NotSupportedException("SetItem")
    End Sub
    ''' <summary>
    ''' Clear is refused, so removing all signals means removing them one at a time through
    ''' RemoveItem.
    ''' </summary>
    Protected Overrides Sub ClearItems()
        Throw New NotSupportedException("ClearItems")
    End Sub


    Public Function Engine() As DccEngine
        ' Returns Nothing when the configuration has no Semaphore2, so SetDirty then does nothing.
        If Semaphore2 Is Nothing Then Return Nothing
        Return Semaphore2.Engine
    End Function
    Public Sub SetDirty()
        If Engine() IsNot Nothing Then Engine.Dirty = True
    End Sub


    ''' <summary>
    ''' Tries n, then n2, n3 and so on, and returns the first that equals no signal's Name. For
    ''' example, with "A" and "A2" present, "A" gives "A3". The loop ends because the list is
    ''' finite.
    ''' </summary>
    Public Function MakeNameUnique(ByVal n As String) As String

        Dim s As String = n
        Dim i As Int32 = 1
        Do
            Dim ss As String
            If i = 1 Then ss = s Else ss = s & CStr(i)

            Dim ok As Boolean = True
            For Each zx As Semaphore2Signal In Me
                ' zx is compared with the list, not with a signal, so every signal's name counts,
                ' which is why the Name setter clears its own name first.
                If zx IsNot Me AndAlso ss = zx.Name Then
                    ok = False
                    Exit For
                End If
            Next
            If ok Then Return ss
            i = i + 1
        Loop
    End Function

End Class
