' Stand-in for Microsoft.VisualBasic.PowerPacks (the Visual Basic Power Packs line and shape
' controls), used by Form_Lokomotywy: a ShapeContainer control holding LineShapes. Only the members
' the designer sets; the container paints its lines.
Imports System.Drawing
Imports System.Windows.Forms

Public MustInherit Class Shape
  Public Property Name As String
  Public Property BorderColor As Color = SystemColors.WindowText
  Friend Parent As ShapeContainer
  Protected Friend MustOverride Sub Paint(g As Graphics)
  Protected Sub Invalidate()
    If Parent IsNot Nothing Then Parent.Invalidate()
  End Sub
End Class

Public Class LineShape
  Inherits Shape
  Private m_X1, m_Y1, m_X2, m_Y2 As Integer
  Public Property X1 As Integer
    Get
      Return m_X1
    End Get
    Set(value As Integer)
      m_X1 = value : Invalidate()
    End Set
  End Property
  Public Property Y1 As Integer
    Get
      Return m_Y1
    End Get
    Set(value As Integer)
      m_Y1 = value : Invalidate()
    End Set
  End Property
  Public Property X2 As Integer
    Get
      Return m_X2
    End Get
    Set(value As Integer)
      m_X2 = value : Invalidate()
    End Set
  End Property
  Public Property Y2 As Integer
    Get
      Return m_Y2
    End Get
    Set(value As Integer)
      m_Y2 = value : Invalidate()
    End Set
  End Property
  Protected Friend Overrides Sub Paint(g As Graphics)
    Using p As New Pen(BorderColor)
      g.DrawLine(p, X1, Y1, X2, Y2)
    End Using
  End Sub
End Class

Public Class ShapeCollection
  Inherits System.Collections.ObjectModel.Collection(Of Shape)
  Private ReadOnly m_Owner As ShapeContainer
  Friend Sub New(owner As ShapeContainer)
    m_Owner = owner
  End Sub
  Public Sub AddRange(shapes As Shape())
    For Each s As Shape In shapes
      Add(s)
    Next
  End Sub
  Protected Overrides Sub InsertItem(index As Integer, item As Shape)
    MyBase.InsertItem(index, item)
    item.Parent = m_Owner
    m_Owner.Invalidate()
  End Sub
End Class

' The shapes are drawn on the parent, under its other controls; the container itself stays hidden
' (Mono cannot show sibling windows through a transparent one).
Public Class ShapeContainer
  Inherits Control
  Public ReadOnly Property Shapes As ShapeCollection
  Private m_Parent As Control
  Public Sub New()
    Shapes = New ShapeCollection(Me)
    MyBase.Visible = False
  End Sub
  Protected Overrides Sub SetVisibleCore(value As Boolean)
    MyBase.SetVisibleCore(False)
  End Sub
  Public Shadows Sub Invalidate()
    If m_Parent IsNot Nothing Then m_Parent.Invalidate()
  End Sub
  Protected Overrides Sub OnParentChanged(e As EventArgs)
    MyBase.OnParentChanged(e)
    If m_Parent IsNot Nothing Then RemoveHandler m_Parent.Paint, AddressOf Parent_Paint
    m_Parent = Parent
    If m_Parent IsNot Nothing Then AddHandler m_Parent.Paint, AddressOf Parent_Paint
  End Sub
  Private Sub Parent_Paint(sender As Object, e As PaintEventArgs)
    e.Graphics.TranslateTransform(Left, Top)
    For Each s As Shape In Shapes
      s.Paint(e.Graphics)
    Next
    e.Graphics.TranslateTransform(-Left, -Top)
  End Sub
End Class
