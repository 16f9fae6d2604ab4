' Stores a position on a cell grid as a whole cell index plus a fractional offset inside the cell,
' and converts it to and from pixel coordinates for a given cell size and scroll offset. Each
' mutator first snapshots the current values with Clone and then raises OnAfterChanged carrying
' that snapshot, so listeners can work out how far the point moved. Custom ISerializable code
' persists the four coordinates under fixed keys. The snapshot, ShapeCache_Point and event
' handlers are not persisted.
Imports System.Drawing
Namespace Shapes
''' <summary>
''' Event data for OnAfterChanged. PrevPoint is the copy taken by RaiseBeforeChanged just before the
''' change, so it holds the old coordinates while the sender holds the new ones.
''' </summary>
Public Class RelativePointAfterChange_EventArg
    Inherits EventArgs
    Public ReadOnly PrevPoint As WelraTix.Shapes.RelativePoint
    Public Sub New(ByVal prev As WelraTix.Shapes.RelativePoint)
        PrevPoint = prev

    End Sub
End Class
<System.Serializable()> _
Public Class RelativePoint
    Implements System.Runtime.Serialization.ISerializable

#Region "PROPERTIES XY"
    Private m_X As Int32
    Private m_Y As Int32
    Private m_XPercent As Single
    Private m_YPercent As Single

    ''' <summary>
    ''' Neither Clone nor serialization copies this field, so it starts at (0,0) on clones and on
    ''' deserialized points.
    ''' </summary>
    Friend ShapeCache_Point As System.Drawing.Point

    Public Property X() As Int32
        Get
            Return m_X
        End Get
        Set(ByVal Value As Int32)
            ' Assigning the current value raises no events and leaves the previous snapshot in
            ' place.
            If m_X <> Value Then
                RaiseBeforeChanged()
                m_X = Value
                RaiseAfterChanged()
            End If
        End Set
    End Property
    Public Property Y() As Int32
        Get
            Return m_Y
        End Get
        Set(ByVal Value As Int32)
            If m_Y <> Value Then
                RaiseBeforeChanged()
                m_Y = Value
                RaiseAfterChanged()
            End If
        End Set
    End Property
    Public Property XPercent() As Single
        Get
            Return m_XPercent
        End Get
        Set(ByVal Value As Single)
            ' The comparison is exact, so any Single difference, however small, counts as a
            ' change.
            If m_XPercent <> Value Then
                RaiseBeforeChanged()
                m_XPercent = Value
                RaiseAfterChanged()
            End If
        End Set
    End Property
    Public Property YPercent() As Single
        Get
            Return m_YPercent
        End Get
        Set(ByVal Value As Single)
            If m_YPercent <> Value Then
                RaiseBeforeChanged()
                m_YPercent = Value
                RaiseAfterChanged()
            End If
        End Set
    End Property
#End Region

#Region "SERIALIZATION"
    Public Sub New()

    End Sub
    ''' <summary>
    ''' All four coordinates are read unconditionally, so every key written by GetObjectData must be
    ''' present. No branch depends on the version value. Fields are set directly, so no change
    ''' events fire while loading.
    ''' </summary>
    Protected Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
        Dim ver As Int32 = info.GetInt32("Wersja")

        m_X = info.GetInt32("X")
        m_Y = info.GetInt32("Y")
        m_XPercent = info.GetSingle("XPerc")
        m_YPercent = info.GetSingle("YPerc")
    End Sub
    <Security.Permissions.SecurityPermissionAttribute(Security.Permissions.SecurityAction.Demand, _
    SerializationFormatter:=True)> _
    Public Overridable Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext) Implements System.Runtime.Serialization.ISerializable.GetObjectData
        info.AddValue("X", m_X)
        info.AddValue("Y", m_Y)
        info.AddValue("XPerc", m_XPercent)
        info.AddValue("YPerc", m_YPercent)

        info.AddValue("Wersja", 3)
    End Sub
#End Region
    ''' <summary>
    ''' Copies the four coordinates into a fresh point without raising events on either object.
    ''' Handlers, the snapshot and ShapeCache_Point are not carried over.
    ''' </summary>
    Public Overridable Function Clone() As RelativePoint
        Dim itm As New RelativePoint
        Me.CloneToInternal(itm)
        Return itm
    End Function
    ''' <summary>
    ''' Unlike Clone, this overwrites an existing point and wraps the copy in the target's change
    ''' events, so its listeners see the replaced values and get a snapshot.
    ''' </summary>
    Protected Overridable Sub CloneTo(ByVal itm As RelativePoint)
        itm.RaiseBeforeChanged()
        Me.CloneToInternal(itm)
        itm.RaiseAfterChanged()
    End Sub
    Private Sub CloneToInternal(ByVal itm As RelativePoint)
        itm.m_X = m_X
        itm.m_XPercent = m_XPercent
        itm.m_Y = m_Y
        itm.m_YPercent = m_YPercent
    End Sub

#Region "Zdarzenia"
    Public Event OnBeforeChanged(ByVal sender As Object, ByVal arg As System.EventArgs)
    Public Event OnAfterChanged(ByVal sender As Object, ByVal arg As System.EventArgs)

    ''' <summary>
    ''' Holds the snapshot from the latest RaiseBeforeChanged. It is Nothing until the first change,
    ''' so RaiseAfterChanged called without a preceding RaiseBeforeChanged reports Nothing or an
    ''' older copy as PrevPoint.
    ''' </summary>
    Private m_BeforeChange As RelativePoint

    ''' <summary>
    ''' Call this before writing any field. The Clone here is what later lets RaiseAfterChanged
    ''' report the old position.
    ''' </summary>
    Public Sub RaiseBeforeChanged()
        m_BeforeChange = Clone()
        RaiseEvent OnBeforeChanged(Me, Nothing)
    End Sub
    Public Sub RaiseAfterChanged()
        RaiseEvent OnAfterChanged(Me, New RelativePointAfterChange_EventArg(m_BeforeChange))
    End Sub
#End Region

    ''' <summary>
    ''' Gives the pixel position from the grid origin as cells times size plus a fraction of a cell.
    ''' With X=3, XPercent=0.5 and 20-pixel cells, x = 60 + 10 = 70. The sum is a Single and is
    ''' converted to Integer for Point.
    ''' </summary>
    Public Function ToPoint(ByVal cellSizeInPixels As Integer) As System.Drawing.Point
        Return New Point(Me.X * cellSizeInPixels + Me.XPercent * cellSizeInPixels, Me.Y * cellSizeInPixels + Me.YPercent * cellSizeInPixels)
    End Function
    ''' <summary>
    ''' Works like the other overload but adds the sheet's scroll offset, so the result is in
    ''' scrolled drawing coordinates. FromPoint inverts this.
    ''' </summary>
    Public Function ToPoint(ByVal par As Sheet_DrawParam) As System.Drawing.Point
        Return New Point(Me.X * par.CellSizeInPixels + par.AutoScrollPosition_X + Me.XPercent * par.CellSizeInPixels, Me.Y * par.CellSizeInPixels + par.AutoScrollPosition_Y + Me.YPercent * par.CellSizeInPixels)
    End Function
    Public Sub FromPoint(ByVal par As Sheet_DrawParam, ByVal p As System.Drawing.Point)
        Me.RaiseBeforeChanged()
        ' Integer division truncates toward zero to give the cell index, and a zero cell size
        ' throws DivideByZeroException. With p.X=70, scroll 0 and 20-pixel cells, 70 \ 20 = 3. A
        ' negative offset such as -10 gives cell 0, not -1.
        m_X = CInt(p.X - par.AutoScrollPosition_X) \ par.CellSizeInPixels
        ' The remainder divided by the cell size gives the fraction: (70 - 60) / 20 = 0.5. In the
        ' -10 case the result is -0.5, so the fraction carries the sign.
        m_XPercent = CSng((p.X - par.AutoScrollPosition_X - m_X * par.CellSizeInPixels) / par.CellSizeInPixels)
        m_Y = CInt(p.Y - par.AutoScrollPosition_Y) \ par.CellSizeInPixels
        m_YPercent = CSng((p.Y - par.AutoScrollPosition_Y - m_Y * par.CellSizeInPixels) / par.CellSizeInPixels)
        Me.RaiseAfterChanged()
    End Sub
    ''' <summary>
    ''' Only the cell indices change. The fractional offsets are kept.
    ''' </summary>
    Public Sub SetXY(ByVal x As Integer, ByVal Y As Integer)
        RaiseBeforeChanged()
        m_X = x
        m_Y = Y
        RaiseAfterChanged()
    End Sub
    Public Sub SetAll(ByVal x As Integer, ByVal y As Integer, ByVal XPer As Single, ByVal YPer As Single)
        RaiseBeforeChanged()
        m_X = x
        m_Y = y
        m_XPercent = XPer
        m_YPercent = YPer
        RaiseAfterChanged()
    End Sub

End Class
End Namespace
