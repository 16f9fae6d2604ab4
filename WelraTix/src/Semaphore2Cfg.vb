' Holds one semaphore's configuration: a list of lights, a list of signals and a back-reference to
' the owning semaphore, which is Nothing for a detached configuration. Both lists are built around
' this object. Changes are reported upward through SetDirty. Content can be saved and restored by
' binary serialization, by XML through an open reader or writer, or by XML files that wrap the
' same Configuration element. CopyFrom rebuilds lights first and then signals, so each copied
' light-signal link can find its new light by position.
Imports System.IO
Imports System.Xml
Imports System.Runtime.Serialization
Imports System.Security.Permissions

''' <summary>
''' Konfiguracja semafora - lista lamp i lista sygnałów
''' </summary>
''' <remarks></remarks>
<Serializable()> _
Public Class Semaphore2Cfg
    Implements ISerializable

    Private m_Lights As Semaphore2Light_List
    Private m_Signals As Semaphore2Signal_List
    ''' <summary>
    ''' Nothing when built with the public constructor; SetDirty then does nothing.
    ''' </summary>
    Private ReadOnly m_Semaphore2 As Semaphore2
    Private Const VERSION As Integer = 1

    ''' <summary>
    ''' Lista lamp semafora
    ''' </summary>
    ''' <remarks></remarks>
    Public ReadOnly Property Lights As Semaphore2Light_List
        Get
            Return m_Lights
        End Get
    End Property

    ''' <summary>
    ''' Lista sygnałów semafora
    ''' </summary>
    ''' <remarks></remarks>
    Public ReadOnly Property Signals As Semaphore2Signal_List
        Get
            Return m_Signals
        End Get
    End Property

    ''' <summary>
    ''' Referencja do semafora tej konfiguracji
    ''' </summary>
    ''' <remarks></remarks>
    Public ReadOnly Property Semaphore2 As Semaphore2
        Get
            Return m_Semaphore2
        End Get
    End Property

    '/////////////////////////////////////////////////////////////////////////////////////////////////
    '///    INIT
    '/////////////////////////////////////////////////////////////////////////////////////////////////

    Public Sub New()
        m_Semaphore2 = Nothing
        ' Lists get Me so lights and matrices created later can reach back to this configuration.
        m_Lights = New Semaphore2Light_List(Me)
        m_Signals = New Semaphore2Signal_List(Me)
    End Sub

    Friend Sub New(ByVal s As Semaphore2)
        m_Semaphore2 = s
        m_Lights = New Semaphore2Light_List(Me)
        m_Signals = New Semaphore2Signal_List(Me)
    End Sub

    '/////////////////////////////////////////////////////////////////////////////////////////////////
    '///    SERIALIZE
    '/////////////////////////////////////////////////////////////////////////////////////////////////

#Region "SERIALIZE"
    'do deserializajcji
    Protected Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
        Dim Wersja1 As Integer = info.GetInt32("Wersja1")
        ' Keys read here must match those written in GetObjectData; the signal list travels under
        ' the key "Speeds".
        m_Semaphore2 = DirectCast(info.GetValue("Semaphore2", GetType(Semaphore2)), Semaphore2)
        m_Lights = DirectCast(info.GetValue("Lights", GetType(Semaphore2Light_List)), Semaphore2Light_List)
        m_Signals = DirectCast(info.GetValue("Speeds", GetType(Semaphore2Signal_List)), Semaphore2Signal_List)
    End Sub

    'do serializajcji
    <SecurityPermission(SecurityAction.Demand, SerializationFormatter:=True)> _
    Public Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext) Implements ISerializable.GetObjectData
        info.AddValue("Semaphore2", m_Semaphore2, GetType(Semaphore2))
        info.AddValue("Lights", m_Lights, GetType(Semaphore2Light_List))
        info.AddValue("Speeds", m_Signals, GetType(Semaphore2Signal_List))
        info.AddValue("Wersja1", 1)
    End Sub
#End Region

    '/////////////////////////////////////////////////////////////////////////////////////////////////
    '///    SERIALIZE XML
    '/////////////////////////////////////////////////////////////////////////////////////////////////

#Region "SERIALIZE_XML"

    ''' <summary>
    ''' Serializuje konfiguracje do XMLa
    ''' </summary>
    ''' <param name="x"></param>
    ''' <remarks></remarks>
    Public Sub WriteToXML(ByVal x As XmlWriter)
        ' The Version1 attribute is written on save but not read back by ReadFromXML.
        x.WriteStartElement("Configuration")
        x.WriteAttributeString("Version1", XmlConvert.ToString(1))

        ' Lights go out before Signals, so the light list is rebuilt first when the file is read
        ' back in the same order.
        Lights.WriteToXML(x)
        Signals.WriteToXML(x)

        x.WriteEndElement() '"Configuration"
    End Sub

    ''' <summary>
    ''' Deserializuje konfiguracje z XMLa
    ''' </summary>
    ''' <param name="x"></param>
    ''' <remarks></remarks>
    Public Sub ReadFromXML(ByVal x As XmlReader)
        ' Read replaces rather than merges: existing lights and signals are dropped even if the
        ' XML then turns out to be invalid.
        ClearAll()

        If x.MoveToContent <> XmlNodeType.Element OrElse x.Name <> "Configuration" Then Throw New ApplicationException("Expected <Configuration> element!")

        ' An empty <Configuration/> leaves the configuration empty after ClearAll.
        If Not x.IsEmptyElement Then
            x.ReadStartElement()
            ' The loop stops on the closing Configuration tag without consuming it, leaving the
            ' caller positioned there.
            Do While (x.NodeType <> XmlNodeType.EndElement)
                If x.NodeType = XmlNodeType.Element Then
                    Select Case x.Name
                        Case "Lights"
                            Lights.ReadFromXML(x)
                        Case "Signals"
                            Signals.ReadFromXML(x)
                    End Select
                End If
                ' Each child reader stops on its own end tag, and Skip moves past it; unknown
                ' elements are skipped whole.
                x.Skip()
            Loop
        End If
    End Sub

#End Region

    '/////////////////////////////////////////////////////////////////////////////////////////////////
    '///    CLEAR/COPY
    '/////////////////////////////////////////////////////////////////////////////////////////////////

    ''' <summary>
    ''' Usuwa wszystkie sygnały i lampy
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub ClearAll()
        ' Items are removed one at a time because the light list throws NotSupportedException from
        ' ClearItems. Each light removal also removes that light's matrix links.
        While Signals.Count > 0
            Signals.RemoveAt(0)
        End While
        While Lights.Count > 0
            Lights.RemoveAt(0)
        End While
    End Sub

    ''' <summary>
    ''' Kopiuje lampy, sygnały i ich powiązania z innej konfiguracji
    ''' </summary>
    ''' <param name="s"></param>
    ''' <remarks></remarks>
    Public Sub CopyFrom(ByVal s As Semaphore2Cfg)
        ClearAll()

        ' A Semaphore2Light constructor adds the new light to this configuration's Lights, so the
        ' copies keep source order.
        For Each srcLight As Semaphore2Light In s.Lights
            Dim l As New Semaphore2Light(Me)
            l.CopyFrom(srcLight)
        Next

        Dim srcSignal As Semaphore2Signal
        Dim newSignal As Semaphore2Signal
        For Each srcSignal In s.Signals
            newSignal = New Semaphore2Signal(Me)
            newSignal.CopyFrom(srcSignal)
            For Each srcMatrix As Semaphore2Matrix In srcSignal.Lights
                ' The link is mapped by position. With source lights [A, B], a matrix on B gives
                ' IndexOf = 1, and Lights.Item(1) is the copy of B.
                Dim m As New Semaphore2Matrix(Lights.Item(s.Lights.IndexOf(srcMatrix.Light)), newSignal)
                ' The Semaphore2Matrix constructor already added the link to both lists; only its
                ' Action remains to copy.
                m.CopyFrom(srcMatrix)
            Next
        Next
    End Sub

    '/////////////////////////////////////////////////////////////////////////////////////////////////
    '///    FILE
    '/////////////////////////////////////////////////////////////////////////////////////////////////

    ''' <summary>
    ''' Zapisuje konfiguracje do pliku XML
    ''' </summary>
    ''' <param name="FileName"></param>
    ''' <param name="Group"></param>
    ''' <param name="Name"></param>
    ''' <remarks></remarks>
    Public Sub WriteToXML(ByVal FileName As String, Optional ByVal Group As String = Nothing, Optional ByVal Name As String = Nothing)
        Dim settings As New XmlWriterSettings()
        settings.Indent = True
        settings.IndentChars = "  "

        ' FileMode.Create overwrites an existing file.
        Using fs As New FileStream(FileName, FileMode.Create, FileAccess.Write)
            Using w As XmlWriter = XmlWriter.Create(fs, settings)
                w.WriteStartDocument()
                w.WriteStartElement("VelteVoFile")
                w.WriteStartElement("SemaphoreConfig")
                ' Group and Name are written only when given; the file reader ignores them.
                If Group IsNot Nothing Then w.WriteAttributeString("Group", Group)
                If Name IsNot Nothing Then w.WriteAttributeString("Name", Name)

                WriteToXML(w)

                w.WriteEndElement() '"SemaphoreConfig"
                w.WriteEndElement() '"VelteVoFile"
                w.WriteEndDocument()
                w.Flush()
                w.Close()
            End Using
            fs.Close()
        End Using
    End Sub

    ''' <summary>
    ''' Wczytuje konfiguracje z pliku XML
    ''' </summary>
    ''' <param name="FileName"></param>
    ''' <remarks></remarks>
    Public Sub ReadFromXML(ByVal FileName As String)
        Dim settings As New XmlReaderSettings()

        Using fs As New FileStream(FileName, FileMode.Open, FileAccess.Read)
            Using r As XmlReader = XmlReader.Create(fs, settings)
                ' ReadStartElement skips the XML declaration and throws XmlException if the root
                ' or the next element has a different name.
                r.ReadStartElement("VelteVoFile")
                r.ReadStartElement("SemaphoreConfig")

                ReadFromXML(r)

                r.Close()
            End Using
            fs.Close()
        End Using
    End Sub

    '/////////////////////////////////////////////////////////////////////////////////////////////////
    '///    ENGINE
    '/////////////////////////////////////////////////////////////////////////////////////////////////

    ''' <summary>
    ''' Ustawia Dirty dla semafora
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub SetDirty()
        ' Detached configurations have no semaphore, so changes to them mark nothing dirty.
        If m_Semaphore2 IsNot Nothing Then m_Semaphore2.SetDirty()
    End Sub

End Class
