' Models a straight track cell that can carry a separate speed limit for each of its two ends,
' indexed by Block.BlockEnds. Each end has its own flag saying whether the limit applies. The
' limits are saved through the binary serialization constructor and GetObjectData, and also
' through SaveToXML. When drawn, the cell shows the limit numbers in its corners. Route code calls
' GetSpeedLimit with the corner a train is heading to, and this lowers a running maximum speed.
' Option Strict Off lets the enum values index the two-element arrays directly.
Option Strict Off
<Serializable()> _
Public Class SpeedLimitCell
    Inherits PlanszaTor
    Implements ISpeedLimit

    Private Const VERSION As Int32 = 1

    ''' <summary>
    ''' Both arrays are sized 0..1, one slot per BlockEnds value. SaveToXML pairs RightTopEnd with
    ''' the "0" attributes and LeftBottomEnd with the "1" attributes.
    ''' </summary>
    Private m_SpeedLimit(1) As Int32
    Private m_IsSpeedLimit(1) As Boolean

    ''' <summary>
    ''' Default indexed property, so cell(end) reads or writes the limit. Negative values are
    ''' rejected, but 0 is accepted. The stored value is kept even while the matching IsSpeedLimit
    ''' flag is False.
    ''' </summary>
    Default Public Property SpeedLimit(ByVal ExitEnd As Block.BlockEnds) As Int32
        Get
            Return m_SpeedLimit(ExitEnd)
        End Get
        Set(ByVal value As Int32)
            If value < 0 Then
                Throw New ArgumentException("SpeedLimit")
            Else
                m_SpeedLimit(ExitEnd) = value
            End If
        End Set
    End Property


    ''' <summary>
    ''' Decides whether the stored limit for an end counts at all. Drawing, GetSpeedLimit and
    ''' SaveToXML all check this flag before they use the number.
    ''' </summary>
    Public Property IsSpeedLimit(ByVal exitEnd As Block.BlockEnds) As Boolean
        Get
            Return m_IsSpeedLimit(exitEnd)
        End Get
        Set(ByVal value As Boolean)
            m_IsSpeedLimit(exitEnd) = value
        End Set
    End Property

    Public Sub New(ByVal rogPoczatek As Corners, ByVal rogKoniec As Corners)
        MyBase.new(rogPoczatek, rogKoniec)
    End Sub


    ''' <summary>
    ''' Reads the base class state first, then the four keys written by GetObjectData. The key names
    ''' must stay in step with that method.
    ''' </summary>
    Protected Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
        MyBase.New(info, context)


        Dim Wersja3 As Int32 = info.GetInt32("Wersja3")
        Me.m_SpeedLimit(0) = info.GetInt32("SpeedLimit0")
        Me.m_SpeedLimit(1) = info.GetInt32("SpeedLimit1")
        Me.m_IsSpeedLimit(0) = (info.GetInt32("IsSpeedLimit0") <> 0)
        Me.m_IsSpeedLimit(1) = (info.GetInt32("IsSpeedLimit1") <> 0)
    End Sub
    <System.Security.Permissions.SecurityPermission(System.Security.Permissions.SecurityAction.Demand, SerializationFormatter:=True)> _
    Public Overrides Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)

        MyBase.GetObjectData(info, context)

        info.AddValue("SpeedLimit0", Me.m_SpeedLimit(0))
        info.AddValue("SpeedLimit1", Me.m_SpeedLimit(1))
        info.AddValue("IsSpeedLimit0", Me.m_IsSpeedLimit(0))
        info.AddValue("IsSpeedLimit1", Me.m_IsSpeedLimit(1))
        info.AddValue("Wersja3", VERSION)
    End Sub

    ''' <summary>
    ''' Writes a limit and its flag only for ends whose flag is set. A missing attribute pair
    ''' therefore means that end has no limit.
    ''' </summary>
    Public Overrides Sub SaveToXML(ByVal x As System.Xml.XmlWriter)

        x.WriteStartElement("SpeedLimit")
        SaveToXML_PlanszaTor(x)
        x.WriteAttributeString("Version3", System.Xml.XmlConvert.ToString(VERSION))
        If Me.IsSpeedLimit(Block.BlockEnds.RightTopEnd) Then
            x.WriteAttributeString("IsSpeedLimit0", System.Xml.XmlConvert.ToString(Me.IsSpeedLimit(Block.BlockEnds.RightTopEnd)))
            x.WriteAttributeString("SpeedLimit0", System.Xml.XmlConvert.ToString(Me.SpeedLimit(Block.BlockEnds.RightTopEnd)))
        End If
        If Me.IsSpeedLimit(Block.BlockEnds.LeftBottomEnd) Then
            x.WriteAttributeString("IsSpeedLimit1", System.Xml.XmlConvert.ToString(Me.IsSpeedLimit(Block.BlockEnds.LeftBottomEnd)))
            x.WriteAttributeString("SpeedLimit1", System.Xml.XmlConvert.ToString(Me.SpeedLimit(Block.BlockEnds.LeftBottomEnd)))
        End If
        x.WriteEndElement()
    End Sub

    ''' <summary>
    ''' The copy is built from the two corners only, so its limits and flags start at their defaults
    ''' of 0 and False.
    ''' </summary>
    Public Overrides Function Clone() As Welratix.CellBase
        Return New SpeedLimitCell(Me.Corner1a, Me.Corner1b)
    End Function

    Public Overrides Sub HandleOnDraw(ByVal par As Sheet_DrawParam, ByVal wnetrze As System.Drawing.Rectangle, ByVal KeyName As String)

        Me.Rysuj_Kreska(par, wnetrze, Me.Corner1a, Me.Corner1b, False, CellBase.Rysuj_Kreska_Tryb.PrzezSrodek)
        ' kreska jest malowana przez srodek, w odroznieniu do TurnoutCell, gdzie jest ciag dalszy poza 
        ' srodek, dla sasiedniego pola

        Dim f As New Drawing.Font("Arial", par.FontSize)
        Dim b As New Drawing.SolidBrush(Drawing.Color.Black)

        ' When neither end has a limit, both corners show "?" so that an unset speed-limit cell
        ' can be spotted on the sheet.
        Dim Blank As Boolean = (Not Me.IsSpeedLimit(Block.BlockEnds.LeftBottomEnd) AndAlso Not Me.IsSpeedLimit(Block.BlockEnds.RightTopEnd))

        If Me.IsSpeedLimit(Block.BlockEnds.RightTopEnd) OrElse Blank Then
            Dim s As String
            If Blank Then
                s = "?"
            Else
                s = Me.SpeedLimit(Block.BlockEnds.RightTopEnd).ToString
            End If

            ' The text width is measured so the RightTopEnd label can be right-aligned against the
            ' inner rectangle's right edge.
            Dim wys As System.Drawing.SizeF = par.g.MeasureString(s, f)
            ' The label corners follow the cell's orientation. If Corner1a is the top corner,
            ' RightTopEnd goes top-right and LeftBottomEnd goes bottom-left. Otherwise RightTopEnd
            ' goes bottom-right and LeftBottomEnd goes top-left.
            If Me.Corner1a = Corners.Corner1_Top Then
                par.g.DrawString(s, f, b, wnetrze.X + wnetrze.Width - wys.Width, wnetrze.Y)
            Else
                par.g.DrawString(s, f, b, wnetrze.X + wnetrze.Width - wys.Width, wnetrze.Y + wnetrze.Height - f.Height)
            End If
        End If
        If Me.IsSpeedLimit(Block.BlockEnds.LeftBottomEnd) OrElse Blank Then
            Dim s As String
            If Blank Then
                s = "?"
            Else
                s = Me.SpeedLimit(Block.BlockEnds.LeftBottomEnd).ToString
            End If

            If Me.Corner1a = Corners.Corner1_Top Then
                par.g.DrawString(s, f, b, wnetrze.X, wnetrze.Y + wnetrze.Height - f.Height)
            Else
                par.g.DrawString(s, f, b, wnetrze.X, wnetrze.Y)
            End If
        End If
        ' The font and brush are created on every draw, so they are disposed here to release their
        ' GDI handles.
        b.Dispose()
        f.Dispose()
    End Sub

    ''' <summary>
    ''' Maps ToEnd to an end: Corner1a gives RightTopEnd and Corner1b gives LeftBottomEnd. The
    ''' function only ever lowers maxspeed. It returns True whenever that end has a limit, even if
    ''' the limit is not lower. For example, maxspeed 80 with limit 40 becomes 40 and returns True,
    ''' while maxspeed 30 with limit 40 stays 30 and still returns True. A corner that is not on
    ''' this cell returns False and leaves maxspeed alone.
    ''' </summary>
    Public Function GetSpeedLimit(ByVal FromEnd As Corners, ByVal ToEnd As Corners, ByRef maxspeed As Integer) As Boolean Implements ISpeedLimit.GetSpeedLimit
        Dim cl As Block.BlockEnds
        If ToEnd = Me.Corner1a Then
            cl = Block.BlockEnds.RightTopEnd
        ElseIf ToEnd = Me.Corner1b Then
            cl = Block.BlockEnds.LeftBottomEnd
        Else
            Return False ' TO nie wejdzie i FROM nie moze wejsc, wiec ignorujemy pole
        End If
        If Me.IsSpeedLimit(cl) Then
            If maxspeed > Me.SpeedLimit(cl) Then maxspeed = Me.SpeedLimit(cl)
            Return True
        Else
            Return False
        End If
    End Function
End Class
