' Defines three drawable shapes on ShapeBase: a circle or ellipse, a rectangle with an optional
' picture, and text, each positioned by the RelativePoint objects in its Points list. Each shape
' turns its points into pixels with ToPoint(par), paints with the Graphics in par, and builds the
' same outline in GetInvalidateRegion so the repainted area matches what DrawSelf covers. Clone
' creates a new instance and CopyTo chains through MyBase.CopyTo before copying subclass fields.
' Serialization calls the base first, then stores subclass data under its own keys with a separate
' Wersja2 number.
Imports System.ComponentModel
Imports System.Drawing
Namespace Shapes

#Region "Elipsa/koło"
    <Serializable()> _
    Public Class Shape_Circle
        Inherits ShapeBase

        Private m_IsEllipse As Boolean
        Public Property IsEllipse() As Boolean
            Get
                Return m_IsEllipse
            End Get
            Set(ByVal Value As Boolean)
                If m_IsEllipse <> Value Then
                    m_IsEllipse = Value
                    OnAfterChanged()
                End If
            End Set
        End Property
        Public Sub New()
            MyBase.New(2)
        End Sub
#Region "Serialization"
        Protected Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
            MyBase.New(info, context, 2)

            Dim ver As Int32 = info.GetInt32("Wersja2")
            ' IsEllipse is stored as a Boolean but read back through GetSingle, which converts it.
            ' Any nonzero result means an ellipse.
            m_IsEllipse = (info.GetSingle("IsEllipse") <> 0)
        End Sub
        <Security.Permissions.SecurityPermissionAttribute(Security.Permissions.SecurityAction.Demand, _
        SerializationFormatter:=True)> _
        Public Overrides Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
            MyBase.GetObjectData(info, context)

            info.AddValue("IsEllipse", m_IsEllipse)
            info.AddValue("Wersja2", 1)
        End Sub
#End Region

        Public Overrides Function Clone() As ShapeBase
            Dim itmA As New Shape_Circle
            Me.CopyTo(itmA)
            Return itmA
        End Function
        Protected Overrides Sub CopyTo(ByVal itmA As ShapeBase)
            MyBase.CopyTo(itmA)

            CType(itmA, Shape_Circle).m_IsEllipse = m_IsEllipse
        End Sub

        ''' <summary>
        ''' Points(0) is the centre and Points(1) a corner of the bounding box, so the box extends
        ''' the same distance on the opposite side of the centre. Nothing is drawn with fewer than
        ''' two points.
        ''' </summary>
        Public Overrides Sub DrawSelf(ByVal par As Sheet_DrawParam)
            If Not Me.Points.Count < 2 Then
                Dim p1 As Point = Me.Points(0).ToPoint(par)
                Dim p2 As Point = Me.Points(1).ToPoint(par)

                If IsEllipse = False Then
                    ' For a circle, the larger of the two distances sets both radii. With p1 =
                    ' (100,100) and p2 = (130,110), 30 > 10, so p2.Y becomes 130 and the box is
                    ' (70,70,60,60).
                    If Math.Abs(p2.X - p1.X) > Math.Abs(p2.Y - p1.Y) Then
                        p2.Y = p1.Y + Math.Abs(p2.X - p1.X)
                    Else
                        p2.X = p1.X + Math.Abs(p2.Y - p1.Y)
                    End If
                End If

                ' The box is mirrored around p1, so left = p1.X - dx and width = 2 * dx.
                Dim rec As New Rectangle(p1.X - (p2.X - p1.X), p1.Y - (p2.Y - p1.Y), (p2.X - p1.X) * 2, (p2.Y - p1.Y) * 2)

                ' The fill is painted before the outline, so the outline stays visible on top.
                If Me.Filled Then
                    Using br As Brush = GetBrush(rec)
                        par.g.FillEllipse(br, rec)
                    End Using
                End If
                Using pn As Pen = GetPen()
                    par.g.DrawEllipse(pn, rec)
                End Using
            End If
        End Sub

        ''' <summary>
        ''' Repeats DrawSelf's geometry exactly, so a change to one must be made in the other or
        ''' repaints will miss or overshoot the shape. With fewer than two points the path is empty,
        ''' and so is the region.
        ''' </summary>
        Public Overrides Function GetInvalidateRegion(ByVal par As Sheet_DrawParam) As Region
            Dim gp As New Drawing2D.GraphicsPath

            If Not Me.Points.Count < 2 Then
                Dim p1 As Point = Me.Points(0).ToPoint(par)
                Dim p2 As Point = Me.Points(1).ToPoint(par)

                If IsEllipse = False Then
                    If Math.Abs(p2.X - p1.X) > Math.Abs(p2.Y - p1.Y) Then
                        p2.Y = p1.Y + Math.Abs(p2.X - p1.X)
                    Else
                        p2.X = p1.X + Math.Abs(p2.Y - p1.Y)
                    End If
                End If

                Dim rec As New Rectangle(p1.X - (p2.X - p1.X), p1.Y - (p2.Y - p1.Y), (p2.X - p1.X) * 2, (p2.Y - p1.Y) * 2)

                gp.AddEllipse(rec)
            End If

            ' The region is built before the path is disposed.
            Dim rgn As New Region(gp)
            gp.Dispose()
            Return rgn
        End Function
        ''' <summary>
        ''' When the first point moves, the other points shift by the same cell and fraction deltas,
        ''' so the shape is translated rather than resized. Moving any other point skips to the base
        ''' handling. For example, Points(0) moving from X=2, XPercent=0.25 to X=5, XPercent=0.5
        ''' gives dx=3 and dxp=0.25, so a Points(1) at X=7, XPercent=0.5 becomes X=10,
        ''' XPercent=0.75. Fractions are not normalised, and ToPoint stays correct because it is
        ''' linear.
        ''' </summary>
        Protected Overrides Sub OnPointListAfterChanged(ByVal sender As Object, ByVal arg As System.EventArgs)
            If Me.DisablePointAutoCorection = False Then
                If Me.Points.Count >= 1 Then
                    ' The type check guarantees a PrevPoint snapshot is available before the
                    ' deltas are taken.
                    If sender Is Me.Points(0) AndAlso TypeOf arg Is RelativePointAfterChange_EventArg Then
                        'Jesli mal pierwszy przesunales to zachownj wymiar ksztaltu

                        Dim rarg As RelativePointAfterChange_EventArg = arg
                        Dim dx As Integer = Me.Points(0).X - rarg.PrevPoint.X
                        Dim dy As Integer = Me.Points(0).Y - rarg.PrevPoint.Y
                        Dim dxp As Single = Me.Points(0).XPercent - rarg.PrevPoint.XPercent
                        Dim dyp As Single = Me.Points(0).YPercent - rarg.PrevPoint.YPercent

                        For i As Integer = 1 To Me.Points.Count - 1
                            ' SetAll raises each point's own change events. Their sender is not
                            ' Points(0), so any that reach this handler are not shifted again.
                            Me.Points(i).SetAll(Me.Points(i).X + dx, Me.Points(i).Y + dy, Me.Points(i).XPercent + dxp, Me.Points(i).YPercent + dyp)
                        Next
                    End If
                End If
            End If

            ' The base handling runs in every case, after any shift.
            MyBase.OnPointListAfterChanged(sender, arg)
        End Sub
    End Class
#End Region

#Region "KWADRAT"
    <Serializable()> _
    Public Class Shape_Rect
        Inherits ShapeBase

        ''' <summary>
        ''' Each instance owns its image, because CopyTo clones it instead of sharing it.
        ''' </summary>
        Private m_Picture As System.Drawing.Image
        <Browsable(False)> _
        Public Property Picture() As System.Drawing.Image
            Get
                Return m_Picture
            End Get
            Set(ByVal Value As System.Drawing.Image)
                ' Events are raised even when the same image is assigned again.
                OnBeforeChanged()
                m_Picture = Value
                OnAfterChanged()
            End Set
        End Property
        Public Sub New()
            MyBase.New(2)
        End Sub
        ''' <summary>
        ''' The field is set directly, so no change events fire during construction.
        ''' </summary>
        Public Sub New(ByVal p As System.Drawing.Image)
            MyBase.New(2)
            m_Picture = p
        End Sub
#Region "Serialization"
        Protected Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
            MyBase.New(info, context, 2)

            Dim ver As Int32 = info.GetInt32("Wersja2")
            ' Streams with Wersja2 below 2 carry no picture, so such shapes load without one.
            If (ver >= 2) Then
                m_Picture = info.GetValue("Picture", GetType(System.Drawing.Image))
            End If
        End Sub
        <Security.Permissions.SecurityPermissionAttribute(Security.Permissions.SecurityAction.Demand, _
        SerializationFormatter:=True)> _
        Public Overrides Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
            MyBase.GetObjectData(info, context)

            ' The picture is written even when Nothing, with the declared Image type, so a version
            ' 2 reader always finds the key.
            info.AddValue("Picture", m_Picture, GetType(System.Drawing.Image))
            info.AddValue("Wersja2", 2)
        End Sub
#End Region

        Public Overrides Function Clone() As ShapeBase
            Dim itmA As New Shape_Rect
            Me.CopyTo(itmA)
            Return itmA
        End Function
        Protected Overrides Sub CopyTo(ByVal itmA As ShapeBase)
            MyBase.CopyTo(itmA)

            Dim itm As Shape_Rect = CType(itmA, Shape_Rect)
            ' The image is cloned so the copy can be changed or disposed on its own. With no
            ' source picture the target keeps its own value, which is Nothing for a new instance
            ' from Clone.
            If Not m_Picture Is Nothing Then
                itm.m_Picture = m_Picture.Clone
            End If
        End Sub

        Public Overrides Sub DrawSelf(ByVal par As Sheet_DrawParam)
            If Not Me.Points.Count < 2 Then
                Dim p1 As Point = Me.Points(0).ToPoint(par)
                Dim p2 As Point = Me.Points(1).ToPoint(par)

                ' The corners are sorted so the rectangle has non-negative size whichever way it
                ' was dragged. For example, p1 = (50,80) and p2 = (10,20) give (10,20,40,60).
                If p1.X > p2.X Then
                    Dim t As Integer = p2.X
                    p2.X = p1.X
                    p1.X = t
                End If
                If p1.Y > p2.Y Then
                    Dim t As Integer = p2.Y
                    p2.Y = p1.Y
                    p1.Y = t
                End If

                Dim rec As New Rectangle(p1.X, p1.Y, p2.X - p1.X, p2.Y - p1.Y)

                If Me.Filled Then
                    Using br As Brush = GetBrush(rec)
                        par.g.FillRectangle(br, rec)
                    End Using
                End If

                ' The picture is scaled to fit inside rec with its aspect ratio kept, centred
                ' along the axis with spare room. It is drawn over the fill and under the outline.
                If Not m_Picture Is Nothing Then
                    Dim r As New Rectangle
                    'Dystorsja: zachowaj proporcje 
                    Dim distor As Double = rec.Width / m_Picture.Size.Width
                    ' Fitting to the width comes first. For rec 200x100 and an image of 400x100,
                    ' the factor is 0.5 and ph is 50, which fits, so the image is drawn at 200x50,
                    ' 25 pixels down.
                    Dim ph As Integer = CInt(m_Picture.Height * distor)
                    ' If the width fit is too tall, the height decides. For an image of 100x400 in
                    ' 200x100, ph is 800, so the factor becomes 0.25, the width 25, and x is
                    ' offset by 88 (87.5 rounded by CInt) at full height.
                    If ph <= rec.Height Then
                        'Wpasuj rysunek
                        ' X 
                        r.X = rec.X
                        '  Y Zachowaj srodek
                        r.Y = CInt(rec.Y + (rec.Height - ph) / 2)
                        'Width
                        r.Width = CInt(m_Picture.Width * distor)
                        'Height
                        r.Height = ph
                    Else
                        'Dystorsja: zachowaj proporcje 
                        distor = rec.Height / m_Picture.Size.Height
                        ' Szerokosc 
                        Dim pw As Integer = CInt(m_Picture.Width * distor)
                        '  X 
                        r.X = CInt(rec.X + (rec.Width - pw) / 2)
                        'Y 
                        r.Y = rec.Y
                        'Width
                        r.Width = pw
                        'Height
                        r.Height = CInt(m_Picture.Height * distor)
                    End If
                    par.g.DrawImage(Me.Picture, r)
                End If


                Using pn As Pen = GetPen()
                    par.g.DrawRectangle(pn, rec)
                End Using
            End If
        End Sub

        ''' <summary>
        ''' Mirrors DrawSelf's rectangle. The picture lies inside it, so the rectangle alone covers
        ''' the repaint.
        ''' </summary>
        Public Overrides Function GetInvalidateRegion(ByVal par As Sheet_DrawParam) As Region
            Dim gp As New Drawing2D.GraphicsPath

            If Not Me.Points.Count < 2 Then
                Dim p1 As Point = Me.Points(0).ToPoint(par)
                Dim p2 As Point = Me.Points(1).ToPoint(par)

                If p1.X > p2.X Then
                    Dim t As Integer = p2.X
                    p2.X = p1.X
                    p1.X = t
                End If
                If p1.Y > p2.Y Then
                    Dim t As Integer = p2.Y
                    p2.Y = p1.Y
                    p1.Y = t
                End If

                Dim rec As New Rectangle(p1.X, p1.Y, p2.X - p1.X, p2.Y - p1.Y)

                gp.AddRectangle(rec)
            End If

            Dim rgn As New Region(gp)
            gp.Dispose()
            Return rgn
        End Function
    End Class
#End Region

#Region "Tekst"
    <Serializable()> _
    Public Class Shape_Text
        Inherits ShapeBase

        Private m_Text As String
        Private m_FontName As String = "Arial"
        ''' <summary>
        ''' The font height is a fraction of the cell size in pixels, so 0.5 with 20-pixel cells
        ''' gives a 10-pixel font.
        ''' </summary>
        Private m_FontSizePercent As Single = 0.5F
        Private m_FontBold As Boolean
        Private m_FontItalic As Boolean
        Private m_FontUnderline As Boolean
        Private m_FontStrikeout As Boolean

        Public Property Text() As String
            Get
                Return m_Text
            End Get
            Set(ByVal Value As String)
                ' Events are raised even when the text is unchanged.
                OnBeforeChanged()
                m_Text = Value
                OnAfterChanged()
            End Set
        End Property
        Public Property FontName() As String
            Get
                Return m_FontName
            End Get
            Set(ByVal Value As String)
                ' Nothing is rejected because the name feeds the FontFamily constructor in GetFont
                ' and GetInvalidateRegion.
                If Value Is Nothing Then
                    Throw New ArgumentException("FontName")
                End If
                If m_FontName <> Value Then
                    OnBeforeChanged()
                    m_FontName = Value
                    OnAfterChanged()
                End If
            End Set
        End Property
        Public Property FontSizePercent() As Single
            Get
                Return m_FontSizePercent
            End Get
            Set(ByVal Value As Single)
                If m_FontSizePercent <> Value Then
                    OnBeforeChanged()
                    m_FontSizePercent = Value
                    OnAfterChanged()
                End If
            End Set
        End Property
        Public Property FontBold() As Boolean
            Get
                Return m_FontBold
            End Get
            Set(ByVal Value As Boolean)
                If m_FontBold <> Value Then
                    OnBeforeChanged()
                    m_FontBold = Value
                    OnAfterChanged()
                End If
            End Set
        End Property
        Public Property FontItalic() As Boolean
            Get
                Return m_FontItalic
            End Get
            Set(ByVal Value As Boolean)
                If m_FontItalic <> Value Then
                    OnBeforeChanged()
                    m_FontItalic = Value
                    OnAfterChanged()
                End If
            End Set
        End Property
        Public Property FontUndeline() As Boolean
            Get
                Return m_FontUnderline
            End Get
            Set(ByVal Value As Boolean)
                If m_FontUnderline <> Value Then
                    OnBeforeChanged()
                    m_FontUnderline = Value
                    OnAfterChanged()
                End If
            End Set
        End Property
        Public Property FontStrikeout() As Boolean
            Get
                Return m_FontStrikeout
            End Get
            Set(ByVal Value As Boolean)
                If m_FontStrikeout <> Value Then
                    OnBeforeChanged()
                    m_FontStrikeout = Value
                    OnAfterChanged()
                End If
            End Set
        End Property

        Public Sub New()
            MyBase.New(1)
        End Sub
        ''' <summary>
        ''' Every key is read unconditionally, so a stream missing any of them makes
        ''' SerializationInfo throw SerializationException.
        ''' </summary>
        Protected Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
            MyBase.New(info, context, 1)

            Dim version As Int32 = info.GetInt32("Wersja2")

            m_Text = info.GetString("Text")
            m_FontName = info.GetString("FontName")
            m_FontSizePercent = info.GetSingle("FontSizePercent")

            m_FontBold = info.GetBoolean("FontBold")
            m_FontItalic = info.GetBoolean("FontItalic")
            m_FontUnderline = info.GetBoolean("FontUnderline")
            m_FontStrikeout = info.GetBoolean("FontStrikeout")
        End Sub
        <Security.Permissions.SecurityPermissionAttribute(Security.Permissions.SecurityAction.Demand, _
        SerializationFormatter:=True)> _
        Public Overrides Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
            MyBase.GetObjectData(info, context)

            info.AddValue("Text", m_Text)
            info.AddValue("FontName", m_FontName)
            info.AddValue("FontSizePercent", m_FontSizePercent)

            info.AddValue("FontBold", m_FontBold)
            info.AddValue("FontItalic", m_FontItalic)
            info.AddValue("FontUnderline", m_FontUnderline)
            info.AddValue("FontStrikeout", m_FontStrikeout)

            info.AddValue("Wersja2", 1)
        End Sub

        Public Overrides Function Clone() As ShapeBase
            Dim itmA As New Shape_Text
            Me.CopyTo(itmA)
            Return itmA
        End Function
        Protected Overrides Sub CopyTo(ByVal itmA As ShapeBase)
            MyBase.CopyTo(itmA)

            Dim itm As Shape_Text = CType(itmA, Shape_Text)
            itm.m_FontBold = Me.m_FontBold
            itm.m_FontItalic = Me.m_FontItalic
            itm.m_FontName = Me.m_FontName
            itm.m_FontSizePercent = Me.m_FontSizePercent
            itm.m_FontStrikeout = Me.m_FontStrikeout
            itm.m_FontUnderline = Me.m_FontUnderline
            itm.m_Text = Me.m_Text
        End Sub

        ''' <summary>
        ''' The text is anchored at the top-left by Points(0), and its size follows
        ''' CellSizeInPixels. The Font and the base brush are disposed after the single DrawString
        ''' call.
        ''' </summary>
        Public Overrides Sub DrawSelf(ByVal par As Sheet_DrawParam)
            If Not Me.Points.Count < 1 Then
                Using fnt As Font = GetFont(par.CellSizeInPixels), br As Brush = GetBrush(par)
                    par.g.DrawString(Me.Text, fnt, br, Me.Points(0).ToPoint(par))
                End Using
            End If
        End Sub

        ''' <summary>
        ''' Rebuilds the text outline with the same family, style and pixel size as GetFont, so the
        ''' region follows the glyphs. With no points or Nothing text the region is empty.
        ''' FontFamily throws ArgumentException if the name is not an installed family.
        ''' </summary>
        Public Overrides Function GetInvalidateRegion(ByVal par As Sheet_DrawParam) As Region
            Dim gp As New Drawing2D.GraphicsPath

            If Not Me.Points.Count < 1 Then
                Dim f As FontStyle = FontStyle.Regular
                If m_FontBold Then
                    f = f Or FontStyle.Bold
                End If
                If m_FontItalic Then
                    f = f Or FontStyle.Italic
                End If
                If m_FontUnderline Then
                    f = f Or FontStyle.Underline
                End If
                If m_FontStrikeout Then
                    f = f Or FontStyle.Strikeout
                End If
                Using fa As New FontFamily(m_FontName)

                    If Not Me.Text Is Nothing Then
                        ' AddString takes the style as an Integer and the size as an em height in
                        ' path units, here the same pixel value GetFont uses.
                        gp.AddString(Me.Text, fa, CType(f, Int32), m_FontSizePercent * par.CellSizeInPixels, Me.Points(0).ToPoint(par), StringFormat.GenericDefault)
                    End If
                End Using
            End If

            Dim rgn As New Region(gp)
            gp.Dispose()
            Return rgn
        End Function

        ''' <summary>
        ''' The style flags are combined with Or, so any mix is kept. The size is in pixels through
        ''' GraphicsUnit.Pixel, which matches the em size used for the region. The caller owns the
        ''' returned Font and must dispose it, as DrawSelf does with Using.
        ''' </summary>
        Public Function GetFont(ByVal CellSizeInPixels As Integer) As Font
            Dim f As FontStyle = FontStyle.Regular
            If m_FontBold Then
                f = f Or FontStyle.Bold
            End If
            If m_FontItalic Then
                f = f Or FontStyle.Italic
            End If
            If m_FontUnderline Then
                f = f Or FontStyle.Underline
            End If
            If m_FontStrikeout Then
                f = f Or FontStyle.Strikeout
            End If
            Dim fa As New FontFamily(m_FontName)

            Return New System.Drawing.Font(fa, m_FontSizePercent * CellSizeInPixels, f, System.Drawing.GraphicsUnit.Pixel)
        End Function
    End Class
#End Region
End Namespace
