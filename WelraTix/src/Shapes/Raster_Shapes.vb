' Defines serializable drawing shapes and a list that holds them, all built on a common base
' class. The base class holds the border, fill and point data, and the subclasses add drawing, hit
' testing and redraw regions. Every property setter brackets its change with OnBeforeChanged and
' OnAfterChanged. Changes to the shared RelativePointList are routed into the same pair. ShapeList
' subscribes to each shape's events and re-raises them, so one listener on the list sees every
' shape edit, insertion and removal.
Option Explicit On 

Imports System.Drawing.Drawing2D

Imports CydaRio.str


Namespace Shapes

    ''' <summary>
    ''' Obiekt kształtu
    ''' </summary>
    <Serializable()> _
    Public MustInherit Class ShapeBase
        Implements System.Runtime.Serialization.ISerializable

        Private m_BorderColor As Color = Color.Black
        Private m_BorderWidth As Integer

        Private m_Filled As Boolean
        Private m_FillColor1 As Color = Color.Black
        Private m_FillColor2 As Color = Color.Black
        Private m_FillMode As LinearGradientMode

        ''' <summary>
        ''' The list is created here but replaced in the deserializing constructor, so its change
        ''' handlers are attached in each constructor rather than once. Its before and after events
        ''' are forwarded to the shape's own pair.
        ''' </summary>
        Private ReadOnly m_Points As New RelativePointList()
        ''' <summary>
        ''' Set only by constructors and by Shape_Lines deserialization. Subclasses pass 4 for an
        ''' arc, 2 for a one-line shape and -1 otherwise.
        ''' </summary>
        Protected m_MaxNoOfPoints As Integer

        ''' <summary>
        ''' When True, Shape_Arc's point handler skips all moving of points and angle recalculation
        ''' and only forwards the change notification.
        ''' </summary>
        Public DisablePointAutoCorection As Boolean

        Public Property BorderColor() As Color
            Get
                Return m_BorderColor
            End Get
            Set(ByVal value As Color)
                ' Assigning the current value returns early, so no before or after events fire and
                ' the shape cache stays valid. The same pattern is used by every setter below.
                If m_BorderColor = value Then Exit Property

                OnBeforeChanged()
                m_BorderColor = value
                OnAfterChanged()
            End Set
        End Property

        Public Property BorderWidth() As Integer
            Get
                Return m_BorderWidth
            End Get
            Set(ByVal value As Integer)
                If m_BorderWidth = value Then Exit Property

                OnBeforeChanged()
                m_BorderWidth = value
                OnAfterChanged()
            End Set
        End Property

        Public Property Filled() As Boolean
            Get
                Return m_Filled
            End Get
            Set(ByVal value As Boolean)
                If m_Filled = value Then Exit Property

                OnBeforeChanged()
                m_Filled = value
                OnAfterChanged()
            End Set
        End Property

        Public Property FillColor1() As Color
            Get
                Return m_FillColor1
            End Get
            Set(ByVal value As Color)
                If m_FillColor1 = value Then Exit Property

                OnBeforeChanged()
                m_FillColor1 = value
                OnAfterChanged()
            End Set
        End Property

        Public Property FillColor2() As Color
            Get
                Return m_FillColor2
            End Get
            Set(ByVal value As Color)
                If m_FillColor2 = value Then Exit Property

                OnBeforeChanged()
                m_FillColor2 = value
                OnAfterChanged()
            End Set
        End Property

        Public Property FillMode() As LinearGradientMode
            Get
                Return m_FillMode
            End Get
            Set(ByVal value As LinearGradientMode)
                If value = m_FillMode Then Exit Property

                OnBeforeChanged()
                m_FillMode = value
                OnAfterChanged()
            End Set
        End Property

        Public ReadOnly Property Points() As RelativePointList
            Get
                Return m_Points
            End Get
        End Property

        ''' <summary>
        ''' Point list edits use the same before/after pair as property edits, so listeners cannot
        ''' tell them apart. The after path also clears ShapeCache_Ready.
        ''' </summary>
        Protected Overridable Sub OnPointListBeforeChanged(ByVal sender As Object, ByVal arg As EventArgs)
            OnBeforeChanged()
        End Sub

        Protected Overridable Sub OnPointListAfterChanged(ByVal sender As Object, ByVal arg As EventArgs)
            OnAfterChanged()
        End Sub


        ''' <summary>
        ''' Maksymalna liczba punktów stosowanych w prktyce
        ''' </summary>
        ReadOnly Property MaxNoOfPoints() As Integer
            Get
                Return m_MaxNoOfPoints
            End Get
        End Property


        ''' <summary>
        ''' The value given here is only stored. Nothing in this class limits how many points are
        ''' added.
        ''' </summary>
        Public Sub New(ByVal MaxNoOfPoints As Integer)
            m_MaxNoOfPoints = MaxNoOfPoints

            AddHandler m_Points.OnBeforeChanged, AddressOf OnPointListBeforeChanged
            AddHandler m_Points.OnAfterChanged, AddressOf OnPointListAfterChanged
        End Sub

        Protected Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, _
                                        ByVal context As System.Runtime.Serialization.StreamingContext, ByVal MaxNoOfPoints As Integer)
            m_MaxNoOfPoints = MaxNoOfPoints

            ' The base version number is read but not acted on, so version 1 is the only layout
            ' this constructor understands.
            Dim a = info.GetInt32("Wersja")

            ' Colors round-trip as 32-bit ARGB integers, matching ToArgb in GetObjectData, so
            ' alpha is preserved.
            m_BorderColor = Color.FromArgb(CType(info.GetInt32("BorderColor"), Integer))
            m_BorderWidth = info.GetInt32("BorderWidth")

            m_Filled = info.GetBoolean("Filled")
            m_FillColor1 = Color.FromArgb(CType(info.GetInt32("FillColor1"), Integer))
            m_FillColor2 = Color.FromArgb(CType(info.GetInt32("FillColor2"), Integer))
            m_FillMode = CType(info.GetInt32("FillMode"), LinearGradientMode)

            ' The deserialized list replaces the one made by the field initializer. Without the
            ' next two lines, point edits after loading would raise no shape events.
            m_Points = CType(info.GetValue("Points", GetType(RelativePointList)), RelativePointList)

            AddHandler m_Points.OnBeforeChanged, AddressOf OnPointListBeforeChanged
            AddHandler m_Points.OnAfterChanged, AddressOf OnPointListAfterChanged

        End Sub

        <System.Security.Permissions.SecurityPermission( _
                      System.Security.Permissions.SecurityAction.Demand, SerializationFormatter:=True)> _
        Public Overridable Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, _
                                        ByVal context As System.Runtime.Serialization.StreamingContext) Implements System.Runtime.Serialization.ISerializable.GetObjectData

            ' Keys here must match the deserializing constructor exactly. Subclasses call this
            ' first and then add their own keys plus "Wersja2".
            info.AddValue("BorderColor", m_BorderColor.ToArgb())
            info.AddValue("BorderWidth", m_BorderWidth)

            info.AddValue("Filled", m_Filled)
            info.AddValue("FillColor1", m_FillColor1.ToArgb())
            info.AddValue("FillColor2", m_FillColor2.ToArgb())
            info.AddValue("FillMode", CType(m_FillMode, Integer))

            info.AddValue("Points", m_Points, GetType(RelativePointList))

            info.AddValue("Wersja", 1)
        End Sub

        Public MustOverride Function Clone() As ShapeBase

        ''' <summary>
        ''' Colors go through the target's public properties, so the target raises change events for
        ''' each value that differs. m_MaxNoOfPoints and DisablePointAutoCorection are not copied,
        ''' because the target's constructor already set the maximum.
        ''' </summary>
        Protected Overridable Sub CopyTo(ByVal itm As ShapeBase)
            CopyBorderColorsTo(itm)
            CopyFillColorsTo(itm)
            m_Points.CloneTo(itm.m_Points)
        End Sub

        Public Sub CopyBorderColorsTo(ByVal itm As ShapeBase)
            itm.BorderColor = BorderColor
            itm.BorderWidth = BorderWidth
        End Sub

        Public Sub CopyFillColorsTo(ByVal itm As ShapeBase)
            itm.FillMode = FillMode
            itm.FillColor1 = FillColor1
            itm.FillColor2 = FillColor2
            itm.Filled = Filled
        End Sub

        Public Event OnBeforeChanged_Event(ByVal sender As Object, ByVal arg As EventArgs)
        Public Event OnAfterChanged_Event(ByVal sender As Object, ByVal arg As EventArgs)

        ''' <summary>
        ''' Raised with Nothing as the argument. ShapeList passes the sender and argument through
        ''' unchanged.
        ''' </summary>
        Public Overridable Sub OnBeforeChanged()
            RaiseEvent OnBeforeChanged_Event(Me, Nothing)
        End Sub
        Public Overridable Sub OnAfterChanged()
            ' The cache flag is cleared before listeners run, so a handler that redraws sees the
            ' shape as stale.
            ShapeCache_Ready = False
            RaiseEvent OnAfterChanged_Event(Me, Nothing)
        End Sub

        ''' <summary>
        ''' Default hit test: builds the shape's redraw region and asks whether any part of the
        ''' rectangle lies in it, using par.g for the coordinate context. The region is disposed on
        ''' exit.
        ''' </summary>
        Public Overridable Function IsInside(ByVal reg As Rectangle, ByVal par As Sheet_DrawParam) As Boolean
            Using rgn As Region = GetInvalidateRegion(par)
                Return rgn.IsVisible(reg, par.g)
            End Using
        End Function

        Public Function GetPen() As Pen
            Return New Pen(m_BorderColor, m_BorderWidth)
        End Function

        ''' <summary>
        ''' Equal colors skip the region work and return a solid brush. Otherwise the gradient spans
        ''' the rounded bounds of the redraw region, so it stretches across the whole shape. The
        ''' caller owns and must dispose the returned brush.
        ''' </summary>
        Public Function GetBrush(ByVal par As Sheet_DrawParam) As Brush
            If m_FillColor1 = m_FillColor2 Then
                Return New SolidBrush(m_FillColor1)
            Else
                Using rgn As Region = GetInvalidateRegion(par)
                    Return GetBrush(Rectangle.Round(rgn.GetBounds(par.g)))
                End Using
            End If
        End Function

        Public Function GetBrush(ByVal r As Rectangle) As Brush
            ' A gradient brush needs a rectangle with non-zero width and height, so a degenerate
            ' rectangle falls back to a solid brush in FillColor1.
            If m_FillColor1 = m_FillColor2 OrElse r.Width = 0 OrElse r.Height = 0 Then
                Return New SolidBrush(m_FillColor1)
            Else
                Return New LinearGradientBrush(r, m_FillColor1, m_FillColor2, m_FillMode)
            End If
        End Function

        Public MustOverride Sub DrawSelf(ByVal par As Sheet_DrawParam)

        Public MustOverride Function GetInvalidateRegion(ByVal par As Sheet_DrawParam) As Region

        ''' <summary>
        ''' Only ever cleared in this code, by OnAfterChanged. Any code that caches a drawn image of
        ''' the shape can use it as a validity flag.
        ''' </summary>
        Friend ShapeCache_Ready As Boolean

    End Class


    ''' <summary>
    ''' Lista shapów
    ''' </summary>
    <Serializable()> _
    Public Class ShapeList
        Inherits CydaRio.Util_BindingList(Of ShapeBase)
        Implements System.Runtime.Serialization.ISerializable

        ''' <summary>
        ''' Shapes enter the list only through InsertItem and leave through RemoveItem, because
        ''' adding new items, replacing items and clearing are all rejected below.
        ''' </summary>
        Public Sub New()
            MyBase.New()
        End Sub

        ''' <summary>
        ''' Konstruktor deserializujący
        ''' </summary>
        Protected Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, _
                                        ByVal context As System.Runtime.Serialization.StreamingContext)
            MyBase.New()
            ' Items restored by LoadFrom get their event handlers from OnItemsLoaded, not from
            ' InsertItem.
            MyBase.LoadFrom(info)

            Dim a = info.GetInt32("Wersja2")
        End Sub

        ''' <summary>
        ''' Reattaches the bubbling handlers to each loaded shape, so edits made after loading still
        ''' reach listeners on the list.
        ''' </summary>
        Protected Overrides Sub OnItemsLoaded()
            For Each itm As ShapeBase In Me
                AddHandler itm.OnBeforeChanged_Event, AddressOf RaiseBeforeChanged
                AddHandler itm.OnAfterChanged_Event, AddressOf RaiseAfterChanged
            Next
        End Sub

        <System.Security.Permissions.SecurityPermission( _
                      System.Security.Permissions.SecurityAction.Demand, SerializationFormatter:=True)> _
        Public Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, _
                                        ByVal context As System.Runtime.Serialization.StreamingContext) Implements System.Runtime.Serialization.ISerializable.GetObjectData

            SaveTo(info)

            info.AddValue("Wersja2", 1)
        End Sub

        Public Event OnBeforeChanged(ByVal sender As Object, ByVal arg As EventArgs)
        Public Event OnAfterChanged(ByVal sender As Object, ByVal arg As EventArgs)


        Sub RaiseBeforeChanged(ByVal sender As Object, ByVal arg As EventArgs)
            RaiseEvent OnBeforeChanged(sender, arg)
        End Sub
        Sub RaiseAfterChanged(ByVal sender As Object, ByVal arg As EventArgs)
            RaiseEvent OnAfterChanged(sender, arg)
        End Sub

        ''' <summary>
        ''' AddNew is refused because ShapeBase is abstract and the list cannot pick a concrete
        ''' shape to create.
        ''' </summary>
        Protected Overrides Sub OnAddingNew(ByVal e As System.ComponentModel.AddingNewEventArgs)
            Throw New System.NotSupportedException("AddNew")
        End Sub


        ''' <summary>
        ''' The before event fires while the shape is still in the list, and the after event fires
        ''' once it is gone and unsubscribed. Listeners can therefore invalidate the old area first
        ''' and redraw afterwards.
        ''' </summary>
        Protected Overrides Sub RemoveItem(ByVal index As Integer)
            Dim oldEl As ShapeBase = Me(index)
            RaiseBeforeChanged(oldEl, New EventArgs())
            MyBase.RemoveItem(index)
            RemoveHandler oldEl.OnBeforeChanged_Event, AddressOf RaiseBeforeChanged
            RemoveHandler oldEl.OnAfterChanged_Event, AddressOf RaiseAfterChanged
            RaiseAfterChanged(oldEl, New EventArgs())
        End Sub

        ''' <summary>
        ''' A shape already in the list is silently ignored, so it is never subscribed twice and
        ''' never appears twice. Only a new shape raises the before and after events.
        ''' </summary>
        Protected Overrides Sub InsertItem(ByVal index As Integer, ByVal item As ShapeBase)
            If IndexOf(item) < 0 Then
                RaiseBeforeChanged(item, New EventArgs())
                MyBase.InsertItem(index, item)
                AddHandler item.OnBeforeChanged_Event, AddressOf RaiseBeforeChanged
                AddHandler item.OnAfterChanged_Event, AddressOf RaiseAfterChanged
                RaiseAfterChanged(item, New EventArgs())
            End If
        End Sub

        ''' <summary>
        ''' Replacing an item by index would skip the subscribe and unsubscribe logic in InsertItem
        ''' and RemoveItem, so it is refused. ClearItems below is refused too, so the list can only
        ''' be emptied by removing items one by one.
        ''' </summary>
        Protected Overrides Sub SetItem(ByVal index As Integer, ByVal item As ShapeBase)
            Throw New System.NotSupportedException("SetItem")
        End Sub

        Protected Overrides Sub ClearItems()
            Throw New System.NotSupportedException("ClearItems")
        End Sub

    End Class


    ''' <summary>
    ''' Kształt linii
    ''' </summary>
    <Serializable()> _
    Public Class Shape_Lines
        Inherits ShapeBase

        ''' <summary>
        ''' Set only by the constructor, deserialization and CopyTo. It decides whether the maximum
        ''' point count is 2.
        ''' </summary>
        Private m_IsOneLine As Boolean
        ReadOnly Property IsOneLine() As Boolean
            Get
                Return m_IsOneLine
            End Get
        End Property


        Public Sub New(ByVal IsOneLine As Boolean)
            ' IIf returns Object, so the chosen 2 or -1 is converted to Integer when passed to the
            ' base constructor.
            MyBase.New(IIf(IsOneLine, 2, -1))
            m_IsOneLine = IsOneLine
        End Sub

        ''' <summary>
        ''' Konstruktor deserializujący
        ''' </summary>
        Protected Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, _
                                        ByVal context As System.Runtime.Serialization.StreamingContext)
            MyBase.New(info, context, -1)

            Dim a = info.GetInt32("Wersja2")

            ' The flag is read back as a Single and compared with zero, so any non-zero stored
            ' value means one line.
            m_IsOneLine = (info.GetSingle("IsOneLine") <> 0)
            ' The base constructor was given -1, so a one-line shape restores its limit of 2 here.
            If m_IsOneLine = True Then m_MaxNoOfPoints = 2
        End Sub

        <System.Security.Permissions.SecurityPermission( _
                      System.Security.Permissions.SecurityAction.Demand, SerializationFormatter:=True)> _
        Public Overrides Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, _
                                        ByVal context As System.Runtime.Serialization.StreamingContext)

            MyBase.GetObjectData(info, context)
            info.AddValue("IsOneLine", m_IsOneLine)
            info.AddValue("Wersja2", 1)
        End Sub

        Public Overrides Function Clone() As ShapeBase
            Dim bri As New Shape_Lines(IsOneLine)
            CopyTo(bri)
            Return bri
        End Function

        ''' <summary>
        ''' The cast assumes itmA is a Shape_Lines, which holds when it is called from Clone above.
        ''' </summary>
        Protected Overrides Sub CopyTo(ByVal itmA As ShapeBase)
            MyBase.CopyTo(itmA)
            Dim itm As Shape_Lines = CType(itmA, Shape_Lines)
            itm.m_IsOneLine = m_IsOneLine
        End Sub

        ''' <summary>
        ''' Points are converted through par into device coordinates once and reused for both the
        ''' fill and the outline. The fill is drawn first so the border stays on top.
        ''' </summary>
        Public Overrides Sub DrawSelf(ByVal par As Sheet_DrawParam)
            If Points.Count > 0 Then
                Dim p1(Points.Count - 1) As Point
                Dim iLP As Integer = 0
                For Each rp As RelativePoint In Points
                    p1(iLP) = rp.ToPoint(par)
                    iLP += 1
                Next

                If Filled Then
                    Using br As Brush = GetBrush(par)
                        par.g.FillPolygon(br, p1)
                    End Using
                End If
                ' DrawLines needs at least two points, so a single point can be filled but is
                ' never outlined.
                If iLP >= 2 Then
                    Using pn As Pen = GetPen()
                        par.g.DrawLines(pn, p1)
                    End Using
                End If


            End If
        End Sub


        ''' <summary>
        ''' Builds a path from the same converted points as DrawSelf. With no points the path stays
        ''' empty, and so does the returned region.
        ''' </summary>
        Public Overrides Function GetInvalidateRegion(ByVal par As Sheet_DrawParam) As Region
            Dim rp As New GraphicsPath
            If Points.Count > 0 Then

                ' Two points are added as one line segment, and any other count goes through
                ' AddLines with the full array.
                If Points.Count = 2 Then
                    rp.AddLine(Points(0).ToPoint(par), Points(1).ToPoint(par))
                Else
                    Dim p1(Points.Count - 1) As Point
                    Dim iLP As Integer = 0
                    For Each rp2 As RelativePoint In Points
                        p1(iLP) = rp2.ToPoint(par)
                        iLP += 1
                    Next
                    rp.AddLines(p1)
                End If
            End If

            Dim rgn As New Region(rp)
            rp.Dispose()
            Return rgn
        End Function

        ''' <summary>
        ''' Two points use the exact segment test below, converting through par.CellSizeInPixels.
        ''' Any other count falls back to the region test in the base class.
        ''' </summary>
        Public Overrides Function IsInside(ByVal reg As Rectangle, ByVal par As Sheet_DrawParam) As Boolean
            ' The first hit is when either endpoint lies inside the rectangle. Next, the segment
            ' is intersected with each of the four rectangle edges. If none of these hits, the
            ' function ends without a Return and yields False.
            If Points.Count = 2 Then
                Dim pt1 = Points(0).ToPoint(par.CellSizeInPixels)
                Dim pt2 = Points(1).ToPoint(par.CellSizeInPixels)
                If reg.Contains(pt1) OrElse reg.Contains(pt2) Then Return True

                ' This solves y = a1*x + b1 at the left and right edges and hits when y falls
                ' between Top and Bottom and the edge lies within the segment's X range.
                ' For example, (0,0) to (10,20) gives a1 = 2 and b1 = 0,
                ' so Left = 2 gives y = 4. A vertical line skips this block.
                If pt1.X <> pt2.X Then
                    Dim a1 As Single = (pt1.Y - pt2.Y) / (pt1.X - pt2.X)
                    Dim b1 As Single = pt1.Y - pt1.X * a1

                    Dim y_ As Single
                    y_ = reg.Left * a1 + b1
                    If reg.Top <= y_ AndAlso y_ <= reg.Bottom AndAlso Math.Min(pt1.X, pt2.X) <= reg.Left AndAlso reg.Left <= Math.Max(pt1.X, pt2.X) Then Return True

                    y_ = reg.Right * a1 + b1
                    If reg.Top <= y_ AndAlso y_ <= reg.Bottom AndAlso Math.Min(pt1.X, pt2.X) <= reg.Right AndAlso reg.Right <= Math.Max(pt1.X, pt2.X) Then Return True
                End If

                ' Same method with the axes swapped: x = a1*y + b1 is solved at the top and bottom
                ' edges. For (0,0) to (10,20), a1 = 0.5 and b1 = 0, so Top = 4 gives x = 2. A
                ' horizontal segment skips this block. The "/" operator gives a floating result,
                ' so slopes are not truncated.
                If pt1.Y <> pt2.Y Then
                    Dim a1 As Single = (pt1.X - pt2.X) / (pt1.Y - pt2.Y)
                    Dim b1 As Single = pt1.X - pt1.Y * a1

                    Dim x_ As Single
                    x_ = reg.Top * a1 + b1
                    If reg.Left <= x_ AndAlso x_ <= reg.Right AndAlso Math.Min(pt1.Y, pt2.Y) <= reg.Top AndAlso reg.Top <= Math.Max(pt1.Y, pt2.Y) Then Return True

                    x_ = reg.Bottom * a1 + b1
                    If reg.Left <= x_ AndAlso x_ <= reg.Right AndAlso Math.Min(pt1.Y, pt2.Y) <= reg.Bottom AndAlso reg.Bottom <= Math.Max(pt1.Y, pt2.Y) Then Return True
                End If
            Else
                Return MyBase.IsInside(reg, par)
            End If
        End Function

    End Class


    ''' <summary>
    ''' Kształt łuku
    ''' </summary>
    <Serializable()> _
    Public Class Shape_Arc
        Inherits ShapeBase

        ''' <summary>
        ''' A sweep of 360 from 0 draws a full ellipse until point edits set the angles.
        ''' </summary>
        Private m_StartAngle As Single = 0
        Private m_Angle As Single = 360

        Public Property StartAngle() As Single
            Get
                Return m_StartAngle
            End Get
            Set(ByVal value As Single)
                If m_StartAngle = value Then Exit Property

                OnBeforeChanged()
                m_StartAngle = value
                OnAfterChanged()
            End Set
        End Property

        Public Property Angle() As Single
            Get
                Return m_Angle
            End Get
            Set(ByVal value As Single)
                If m_Angle = value Then Exit Property

                OnBeforeChanged()
                m_Angle = value
                OnAfterChanged()
            End Set
        End Property


        ''' <summary>
        ''' An arc uses up to four points: center, corner offset, start direction and end direction,
        ''' as OnPointListAfterChanged reads them.
        ''' </summary>
        Public Sub New()
            MyBase.New(4)
        End Sub

        ''' <summary>
        ''' Konstruktor deserializujący
        ''' </summary>
        Protected Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, _
                                        ByVal context As System.Runtime.Serialization.StreamingContext)
            MyBase.New(info, context, 4)

            Dim a = info.GetInt32("Wersja2")

            m_StartAngle = info.GetSingle("StartAngle")
            m_Angle = info.GetSingle("Angle")
        End Sub

        <System.Security.Permissions.SecurityPermission( _
                      System.Security.Permissions.SecurityAction.Demand, SerializationFormatter:=True)> _
        Public Overrides Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, _
                                        ByVal context As System.Runtime.Serialization.StreamingContext)

            MyBase.GetObjectData(info, context)
            info.AddValue("StartAngle", m_StartAngle)
            info.AddValue("Angle", m_Angle)
            info.AddValue("Wersja2", 1)
        End Sub

        Public Overrides Function Clone() As ShapeBase
            Dim bri As New Shape_Arc
            CopyTo(bri)
            Return bri
        End Function

        Protected Overrides Sub CopyTo(ByVal itmA As ShapeBase)
            MyBase.CopyTo(itmA)
            Dim itm As Shape_Arc = CType(itmA, Shape_Arc)

            ' The angles are copied straight to the fields, so, unlike colors copied through
            ' properties, they raise no change events on the clone.
            itm.m_Angle = m_Angle
            itm.m_StartAngle = m_StartAngle
        End Sub

        ''' <summary>
        ''' Points(0) is the center and Points(1) sets half the width and height. Fewer than two
        ''' points draw nothing.
        ''' </summary>
        Public Overrides Sub DrawSelf(ByVal par As Sheet_DrawParam)
            If Points.Count < 2 Then Exit Sub

            Dim pt1 = Points(0).ToPoint(par)
            Dim pt2 = Points(1).ToPoint(par)

            ' When the two points share an X or a Y, the ellipse would have zero size, so nothing
            ' is drawn. GetInvalidateRegion uses the same test.
            If pt1.X <> pt2.X AndAlso pt1.Y <> pt2.Y Then
                ' The box is mirrored around the center. A center of (10,10) with a corner of
                ' (14,13) gives X=6, Y=7, W=8, H=6. A corner of (6,13) gives W=-8, which the next
                ' lines normalize to X=6, W=8.
                Dim rp As New Rectangle(pt1.X - (pt2.X - pt1.X), pt1.Y - (pt2.Y - pt1.Y), (pt2.X - pt1.X) * 2, (pt2.Y - pt1.Y) * 2)
                If rp.Height < 0 Then rp.Y += rp.Height : rp.Height = -rp.Height
                If rp.Width < 0 Then rp.X += rp.Width : rp.Width = -rp.Width


                If Filled Then
                    Using br As Brush = GetBrush(rp)
                        par.g.FillPie(br, rp, StartAngle, Angle)
                    End Using
                End If
                Using pn As Pen = GetPen()
                    par.g.DrawArc(pn, rp, StartAngle, Angle)
                End Using
            End If
        End Sub


        ''' <summary>
        ''' Uses the full ellipse rather than just the arc segment, so the redraw area covers any
        ''' start angle and sweep. It is empty under the same conditions in which DrawSelf draws
        ''' nothing.
        ''' </summary>
        Public Overrides Function GetInvalidateRegion(ByVal par As Sheet_DrawParam) As Region
            Dim rp As New GraphicsPath

            If Points.Count >= 2 Then

                Dim pt1 = Points(0).ToPoint(par)
                Dim pt2 = Points(1).ToPoint(par)

                If pt1.X <> pt2.X AndAlso pt1.Y <> pt2.Y Then
                    Dim rp2 As New Rectangle(pt1.X - (pt2.X - pt1.X), pt1.Y - (pt2.Y - pt1.Y), (pt2.X - pt1.X) * 2, (pt2.Y - pt1.Y) * 2)
                    If rp2.Height < 0 Then rp2.Y += rp2.Height : rp2.Height = -rp2.Height
                    If rp2.Width < 0 Then rp2.X += rp2.Width : rp2.Width = -rp2.Width

                    rp.AddEllipse(rp2)
                End If
            End If

            Dim rgn As New Region(rp)
            rp.Dispose()
            Return rgn
        End Function

        ''' <summary>
        ''' Runs after each point change. Moving the center drags the other points along, Points(2)
        ''' sets StartAngle, and Points(3) sets the sweep. The base call at the end always forwards
        ''' the notification and clears the cache.
        ''' </summary>
        Protected Overrides Sub OnPointListAfterChanged(ByVal sender As Object, ByVal arg As EventArgs)
            If Not DisablePointAutoCorection Then

                ' Only a change carrying the previous position can be turned into a move. The same
                ' pixel and percent deltas are applied to every other point, so the arc keeps its
                ' shape. For example, moving the center by (5,-3) moves each other point by
                ' (5,-3).
                If Points.Count >= 1 AndAlso sender Is Points(0) AndAlso TypeOf arg Is RelativePointAfterChange_EventArg Then
                    Dim a As RelativePointAfterChange_EventArg = CType(arg, RelativePointAfterChange_EventArg)

                    Dim pX, pY As Integer
                    pX = Points(0).X - a.PrevPoint.X
                    pY = Points(0).Y - a.PrevPoint.Y

                    Dim pPX, pPY As Single
                    pPX = Points(0).XPercent - a.PrevPoint.XPercent
                    pPY = Points(0).YPercent - a.PrevPoint.YPercent

                    ' Each SetAll call changes another point and raises this handler again with
                    ' that point as sender. When that point is Points(2) or Points(3), the angles
                    ' are recomputed from its new position.
                    For i As Integer = 1 To Points.Count - 1
                        Points(i).SetAll(Points(i).X + pX, Points(i).Y + pY, Points(i).XPercent + pPX, Points(i).YPercent + pPY)
                    Next
                End If

                ' The start angle is the direction from the center to Points(2), converted from
                ' radians to degrees and then folded into 0 to 360. The Y axis points down, so
                ' angles grow clockwise on screen.
                If Points.Count >= 3 AndAlso sender Is Points(2) Then
                    ' Both points are converted with the fixed argument 100 rather than a draw
                    ' parameter, so the angle is computed without a Sheet_DrawParam.
                    Dim pt0 As Point = Points(0).ToPoint(100)
                    Dim pt1 As Point = Points(2).ToPoint(100)

                    Dim dX = pt1.X - pt0.X
                    Dim alf As Double = Math.Atan2(pt1.Y - pt0.Y, dX)
                    alf = alf / Math.PI * 180
                    If alf < 0 Then alf += 360
                    StartAngle = CSng(alf)

                    If Points.Count = 3 Then
                        ' With no end point yet, the sweep runs to the next horizontal. A center
                        ' of (0,0) and Points(2) at (10,10) gives 45°, so Angle = 135 and the arc
                        ' ends at 180. At 270° the sweep is 90 and ends at 360.
                        If alf < 180 Then Angle = 180 - StartAngle Else Angle = 360 - StartAngle
                    End If

                End If

                ' Also runs when Points(2) moved, after StartAngle was just updated, so the sweep
                ' is measured against the new start. That is why this block comes after the one
                ' above.
                If Points.Count >= 4 AndAlso (sender Is Points(3) Or sender Is Points(2)) Then
                    Dim pt0 As Point = Points(0).ToPoint(100)
                    Dim pt1 As Point = Points(3).ToPoint(100)

                    Dim dX = pt1.X - pt0.X
                    Dim alf As Double = Math.Atan2(pt1.Y - pt0.Y, dX)
                    alf = alf / Math.PI * 180
                    ' The sweep is the end direction minus the start, wrapped to be non-negative.
                    ' With StartAngle 300 and Points(3) at 30°, alf is -270, which becomes 90.
                    alf -= StartAngle
                    While alf < 0 : alf += 360 : End While
                    Angle = CSng(alf)

                End If
            End If
            ' Called after any angle updates, so listeners receive a single final after-change for
            ' the point edit, even though the Angle and StartAngle setters may already have raised
            ' their own.
            MyBase.OnPointListAfterChanged(sender, arg)
        End Sub

    End Class
End Namespace
