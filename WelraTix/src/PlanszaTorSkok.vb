' Models one end of a jump or tunnel link: a cell at a single corner, paired with another cell of
' the same type. A walk entering at this cell's corner continues in the partner, using the
' partner's corner. The RefJumpTrack setter keeps the pairing symmetric, and the link is cleared
' before the cell is deleted. The link is kept in the binary stream and written to XML as a cell
' reference, but clones do not copy it. Drawing shows a half line plus either a bracket for a
' tunnel or a triangle for a jump.
Imports System.Xml
Imports System.Drawing
Imports System.Runtime.Serialization
Imports System.Security.Permissions

<Serializable()> _
Public Class PlanszaTorSkok
  Inherits CellBase

#Region " Właściwości "
  ''' <summary>
  ''' Only the drawing depends on the kind; walking behaves the same for both. The value is stored
  ''' as an integer.
  ''' </summary>
  Public Enum Rodzaje
    Przeskok = 0
    Tunel = 1
  End Enum
  Private m_Corner As Corners
  Private m_RefTrack As PlanszaTorSkok
  Private m_Type As Rodzaje = Rodzaje.Tunel
  Public ReadOnly Property Corner() As Corners
    Get
      Return m_Corner
    End Get
  End Property
  ''' <summary>
  ''' Setting the property links both cells. The old partner's back link is cleared, then the new
  ''' partner is detached from its own previous partner and pointed back here. For example, with A
  ''' and B linked, setting A.RefJumpTrack = C leaves B unlinked, unlinks C from any D, and ends
  ''' with A and C linked. Assigning Nothing unlinks both sides, and a link to itself throws.
  ''' </summary>
  Public Property RefJumpTrack() As PlanszaTorSkok
    Get
      Return m_RefTrack
    End Get
    Set(ByVal value As PlanszaTorSkok)
      If value Is Me Then Throw New ArgumentException(My.Resources.PlanszaTorSkok_SetOther_Err)
      'nie można łączyć z samym sobą

      If Not m_RefTrack Is Nothing Then
        m_RefTrack.m_RefTrack = Nothing
        m_RefTrack = Nothing
      End If

      m_RefTrack = value

      If Not m_RefTrack Is Nothing Then
        ' This goes through the setter rather than the field, so the new partner's former partner
        ' also loses its back link.
        m_RefTrack.RefJumpTrack = Nothing
        m_RefTrack.m_RefTrack = Me
      End If

      SetDirty()
    End Set
  End Property
  Public Property Type() As Rodzaje
    Get
      Return m_Type
    End Get
    Set(ByVal value As Rodzaje)
      If m_Type <> value Then
        m_Type = value
        SetDirty()
      End If
    End Set
  End Property
#End Region

#Region " Nowy obiekt "
  Public Sub New(ByVal rog As Corners)
    m_Corner = rog
  End Sub
  ''' <summary>
  ''' Copies the corner and type but not the link, so a clone starts unpaired.
  ''' </summary>
  Public Sub New(ByVal o As PlanszaTorSkok)
    m_Corner = o.m_Corner
    m_Type = o.m_Type
  End Sub
#End Region
#Region " Serializacja "
  Const VERSION As Integer = 1
  Protected Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
    MyBase.New(info, context)
    m_Corner = CType(info.GetInt32("Rog"), Corners)
    ' The partner is stored as an object reference, so deserializing one cell brings its partner
    ' into the same object graph.
    m_RefTrack = CType(info.GetValue("Drugi", GetType(PlanszaTorSkok)), PlanszaTorSkok)
    m_Type = CType(info.GetInt32("Rodzaj"), Rodzaje)
  End Sub
  <SecurityPermission(SecurityAction.Demand, SerializationFormatter:=True)> _
  Public Overrides Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext)
    MyBase.GetObjectData(info, context)
    info.AddValue("Wersja2", VERSION)
    info.AddValue("Rog", CType(m_Corner, Integer)) 'fullserialization
    info.AddValue("Drugi", m_RefTrack, GetType(PlanszaTorSkok))
    info.AddValue("Rodzaj", CType(m_Type, Integer))
  End Sub
#End Region

#Region " Nowe standardowe (Save/Clone/Draw)"
  Public Overrides Sub SaveToXML(ByVal x As XmlWriter)
    x.WriteStartElement("JumpTrack")
    SaveToXML_CellBase(x)
    x.WriteAttributeString("Version2", XmlConvert.ToString(VERSION))
    x.WriteAttributeString("Corner", XmlConvert.ToString(Corner))
    x.WriteAttributeString("Type", XmlConvert.ToString(Type))
    ' The partner is written as a cell reference named RefJumpTrack through its own
    ' SaveToXML_CellRef.
    RefJumpTrack.SaveToXML_CellRef(x, "RefJumpTrack")
    x.WriteEndElement()
  End Sub
  ''' <summary>
  ''' Unlinking through the setter before removal also clears the partner's back link, so no
  ''' remaining cell points at the deleted one.
  ''' </summary>
  Protected Friend Overrides Sub OnBeforeDeleteFromPanel()
    RefJumpTrack = Nothing
  End Sub
  Public Overrides Function Clone() As CellBase
    Return New PlanszaTorSkok(Me)
  End Function
  ''' <summary>
  ''' When the cell is linked, the partner's label follows the localized connecting word in
  ''' parentheses.
  ''' </summary>
  Public Overrides Function ToString() As String
    Dim s As New System.Text.StringBuilder
    s.Append(WezNazwa2)
    If Not RefJumpTrack Is Nothing Then
      s.Append(" (") : s.Append(My.Resources.PlanszaTorSkok_ToString_To) : s.Append(" ") : s.Append(RefJumpTrack.WezNazwa2) : s.Append(")")
    End If

    Return s.ToString
  End Function
  ''' <summary>
  ''' The label is the sheet number (its 1-based position in Engine.Sheets), the sheet name and the
  ''' cell name, for example "2 - Main - J1". It is "?" when the cell is on no sheet.
  ''' </summary>
  Public Function WezNazwa2() As String
    If Sheet Is Nothing Then Return "?"
    Return Array.IndexOf(Sheet.Engine.Sheets, Sheet) + 1 & " - " & Sheet.Name & " - " & Name
  End Function
  Protected Overrides Function NazwaBazowa() As String
    Return My.Resources.PlanszaTorSkok_Name_Default
  End Function
  ''' <summary>Rysuj pomost</summary>
  Public Overrides Sub HandleOnDraw(ByVal par As Sheet_DrawParam, ByVal wnetrze As Rectangle, ByVal keyName As String)
    Rysuj_PolKreski(par, wnetrze, m_Corner)
    Dim wX, wY As Integer
    Using p As New Pen(Sheet.Engine.Parameters.Skok_Kreski, par.HalfLineWidth)

    Dim wage As Integer = 3
    Dim szerokosc As Integer = wnetrze.Width \ 2
    ' The distance argument is half the width, less HalfLineWidth for even-valued corners.
    If Me.Corner Mod 2 = 0 Then szerokosc -= par.HalfLineWidth

    ' A tunnel is an open four-point bracket: two legs at offsets ±wage·HalfLineWidth, joined at
    ' the larger distance. With width 40 and HalfLineWidth 2, an odd corner's legs run from
    ' distance 14 to 22 at ±6, and an even corner's run from 16 to 20.
    If m_Type = Rodzaje.Tunel Then
      Dim pokrasereczki As Integer = wage
      If Me.Corner Mod 2 = 0 Then pokrasereczki = 1
      Dim pp(3) As Point
      Rog2Point2(m_Corner, wnetrze, wX, wY, wage * par.HalfLineWidth, szerokosc - pokrasereczki * par.HalfLineWidth)
      pp(0).X = wX : pp(0).Y = wY
      Rog2Point2(m_Corner, wnetrze, wX, wY, wage * par.HalfLineWidth, szerokosc + par.HalfLineWidth)
      pp(1).X = wX : pp(1).Y = wY
      Rog2Point2(m_Corner, wnetrze, wX, wY, -wage * par.HalfLineWidth, szerokosc + par.HalfLineWidth)
      pp(2).X = wX : pp(2).Y = wY
      Rog2Point2(m_Corner, wnetrze, wX, wY, -wage * par.HalfLineWidth, szerokosc - pokrasereczki * par.HalfLineWidth)
      pp(3).X = wX : pp(3).Y = wY
      par.g.DrawLines(p, pp)
    Else
      ' A jump is a closed triangle, with base ends at ±wage·HalfLineWidth on szerokosc and the
      ' apex at offset 0 and szerokosc + wage·HalfLineWidth; even corners use wage 4. With width
      ' 40 and HalfLineWidth 2, an odd corner gives a base of ±6 at 20 and an even corner a base
      ' of ±8 at 18, both with the apex at 26.
      If Me.Corner Mod 2 = 0 Then wage = 4

      Dim pp(2) As Point
      Rog2Point2(m_Corner, wnetrze, wX, wY, wage * par.HalfLineWidth, szerokosc)
      pp(0).X = wX : pp(0).Y = wY
      Rog2Point2(m_Corner, wnetrze, wX, wY, 0, szerokosc + wage * par.HalfLineWidth)
      pp(1).X = wX : pp(1).Y = wY
      Rog2Point2(m_Corner, wnetrze, wX, wY, -wage * par.HalfLineWidth, szerokosc)
      pp(2).X = wX : pp(2).Y = wY
      par.g.DrawPolygon(p, pp)
    End If
    End Using
  End Sub
#End Region

#Region " Chodzenie "
  ''' <summary>Czy jest jakiekolwiek wyjście?</summary>
  Public Overrides Function Chodzenie_CzyJestWejscie(ByVal kierunekZ As Corners) As Boolean
    If Corner = kierunekZ Then Return True

    Return False
  End Function
  ''' <summary>Przejdź na wyjście</summary>
  Public Overrides Function Chodzenie_ZWejDoWyjscia(ByVal KierunekZ As Corners, ByRef ElementWyjscia As CellBase,
                                                    ByRef KierunekDo As Corners) As Boolean
    ' Entry is possible only at the cell's own corner and only while linked. The exit is the
    ' partner cell, with the partner's corner as KierunekDo: if A at Left is linked to B at Right,
    ' entering A at Left continues in B with KierunekDo = Right.
    If Corner <> KierunekZ Then Return False

    If RefJumpTrack Is Nothing Then Return False

    ElementWyjscia = RefJumpTrack
    KierunekDo = RefJumpTrack.Corner

    Return True
  End Function
  Public Overrides Function Chodzenie_ZWejDoWieluWyjsc(ByVal KierunekZ As Corners, ByRef ElementWyjscia As CellBase,
                                                       ByRef kierunkiDo() As Chodzenie_ZWejDoWieluWyjsc_Kierunki,
                                                       ByVal TylkoDostepna As Boolean) As Boolean
    ' Same rule as Chodzenie_ZWejDoWyjscia, returned as a one-element array; an unlinked cell
    ' yields no exit.
    If Corner <> KierunekZ Then Return False

    If RefJumpTrack Is Nothing Then Return False

    ElementWyjscia = RefJumpTrack
    ReDim kierunkiDo(0)
    kierunkiDo(0).KierunekDo = RefJumpTrack.Corner

    Return True
  End Function
#End Region

End Class
