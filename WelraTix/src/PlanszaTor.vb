' Represents a track cell that holds one straight line between two corners, or two such lines, and
' answers how a walk through the cell continues. The constructors store each line's corners in
' ascending order. JestSkrzyzowanie relies on that order to detect two lines crossing at the
' centre, and the result seeds IsCollision. Ruch_CzyWolneKonce then uses IsCollision to also
' require the crossing line's ends to pass the base check. The same corner fields drive binary
' serialization, XML output, cloning and drawing.
Imports System.Xml
Imports System.Drawing
Imports System.Runtime.Serialization
Imports System.Security.Permissions

<Serializable()> _
Public Class PlanszaTor
  Inherits CellBase

#Region " Właściwości "
  ''' <summary>
  ''' Lower corner of the first line, which every cell has; the constructors swap the pair so that
  ''' _Rog1a is never greater than _Rog1b.
  ''' </summary>
  Private _Rog1a As Corners
  Public ReadOnly Property Corner1a() As Corners
    Get
      Return _Rog1a
    End Get
  End Property
  Private _Rog1b As Corners
  Public ReadOnly Property Corner1b() As Corners
    Get
      Return _Rog1b
    End Get
  End Property
  ''' <summary>
  ''' Ends of the second line, both aaNon for a single-line cell; the methods below test _Rog2a
  ''' against aaNon to decide whether a second line exists.
  ''' </summary>
  Private _Rog2a As Corners
  Public ReadOnly Property Corner2a() As Corners
    Get
      Return _Rog2a
    End Get
  End Property
  Private _Rog2b As Corners
  Public ReadOnly Property Corner2b() As Corners
    Get
      Return _Rog2b
    End Get
  End Property
  ''' <summary>
  ''' Set by the four-corner constructor when it finds a centre crossing, but it can be changed
  ''' later; a change marks the cell dirty.
  ''' </summary>
  Private _SkrzyzowanieKolizyjne As Boolean
  <System.ComponentModel.Browsable(False)> _
  Public Property IsCollision() As Boolean
    Get
      Return _SkrzyzowanieKolizyjne
    End Get
    Set(ByVal value As Boolean)
      If _SkrzyzowanieKolizyjne <> value Then
        _SkrzyzowanieKolizyjne = value
        SetDirty()
      End If
    End Set
  End Property
  Private m_UserDesciption As String
  Public Property UserDesciption() As String
    Get
      Return m_UserDesciption
    End Get
    Set(ByVal value As String)
      If m_UserDesciption <> value Then
        m_UserDesciption = value
        SetDirty()
      End If
    End Set
  End Property
#End Region

#Region " Operacje "
  ''' <summary>
  ''' True only for the two centre crossings: top-bottom with right-left, or the two diagonals. Each
  ''' shape is tested in both orders because the constructors sort corners within a line but not
  ''' which line comes first. For example, Top-Bottom given as the second line still matches the
  ''' second test.
  ''' </summary>
  Public Function JestSkrzyzowanie() As Boolean
    If _Rog1a = Corners.Corner1_Top AndAlso _Rog1b = Corners.Corner5_Bottom AndAlso
      _Rog2a = Corners.Corner3_Right AndAlso _Rog2b = Corners.Corner7_Left Then Return True

    If _Rog2a = Corners.Corner1_Top AndAlso _Rog2b = Corners.Corner5_Bottom AndAlso
      _Rog1a = Corners.Corner3_Right AndAlso _Rog1b = Corners.Corner7_Left Then Return True

    If _Rog1a = Corners.Corner0_LeftTop AndAlso _Rog1b = Corners.Corner4_RightBottom AndAlso
      _Rog2a = Corners.Corner2_RightTop AndAlso _Rog2b = Corners.Corner6_LeftBottom Then Return True

    If _Rog2a = Corners.Corner0_LeftTop AndAlso _Rog2b = Corners.Corner4_RightBottom AndAlso
      _Rog1a = Corners.Corner2_RightTop AndAlso _Rog1b = Corners.Corner6_LeftBottom Then Return True

    Return False
  End Function
#End Region

#Region " Nowy obiekt "
  ''' <summary>
  ''' Sorting makes (Bottom, Top) and (Top, Bottom) give the same state; the second line is cleared
  ''' to aaNon and IsCollision stays false.
  ''' </summary>
  Public Sub New(ByVal rogPoczatek As Corners, ByVal rogKoniec As Corners)
    If rogPoczatek < rogKoniec Then
      _Rog1a = rogPoczatek : _Rog1b = rogKoniec
    Else
      _Rog1a = rogKoniec : _Rog1b = rogPoczatek
    End If

    _Rog2a = Corners.aaNon : _Rog2b = Corners.aaNon
  End Sub

  ''' <summary>
  ''' Each line is sorted on its own. Only a centre crossing turns IsCollision on, so two lines that
  ''' meet elsewhere never count as colliding.
  ''' </summary>
  Public Sub New(ByVal rogPoczatek As Corners, ByVal rogKoniec As Corners, ByVal rog2Poczatek As Corners, ByVal rog2Koniec As Corners)
    If rogPoczatek < rogKoniec Then
      _Rog1a = rogPoczatek : _Rog1b = rogKoniec
    Else
      _Rog1a = rogKoniec : _Rog1b = rogPoczatek
    End If

    If rog2Poczatek < rog2Koniec Then
      _Rog2a = rog2Poczatek : _Rog2b = rog2Koniec
    Else
      _Rog2a = rog2Koniec : _Rog2b = rog2Poczatek
    End If

    If JestSkrzyzowanie() Then
      IsCollision = True
    End If
  End Sub
#End Region
#Region " Serializacja "
  ''' <summary>
  ''' Binary format version, written as Wersja2; version 2 added the stored collision flag and
  ''' version 3 added UserDesciption.
  ''' </summary>
  Const VERSION As Integer = 3
  Protected Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
    MyBase.New(info, context)
    Dim wersja As Integer = info.GetInt32("Wersja2")

    _Rog1a = CType(info.GetInt32("Rog1a"), Corners)
    _Rog1b = CType(info.GetInt32("Rog1b"), Corners)
    _Rog2a = CType(info.GetInt32("Rog2a"), Corners)
    _Rog2b = CType(info.GetInt32("Rog2b"), Corners)

    ' Streams older than version 2 carry no collision flag, so it is recomputed from the geometry.
    ' Newer streams carry the flag, written as a Boolean and read back as an integer, where
    ' non-zero means true.
    If wersja < 2 Then
      If JestSkrzyzowanie() Then
        IsCollision = True
      End If
    Else
      _SkrzyzowanieKolizyjne = info.GetInt32("SkrzyzowanieKolizyjne") <> 0
    End If
    If wersja >= 3 Then
      m_UserDesciption = info.GetString("UserDesciption")
    End If
  End Sub
  <SecurityPermission(SecurityAction.Demand, SerializationFormatter:=True)> _
  Public Overrides Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext)
    MyBase.GetObjectData(info, context)
    info.AddValue("Rog1a", CType(_Rog1a, Integer)) 'fullserialization
    info.AddValue("Rog1b", CType(_Rog1b, Integer)) 'fullserialization
    info.AddValue("Rog2a", CType(_Rog2a, Integer)) 'fullserialization
    info.AddValue("Rog2b", CType(_Rog2b, Integer)) 'fullserialization
    info.AddValue("SkrzyzowanieKolizyjne", _SkrzyzowanieKolizyjne) 'fullserialization
    info.AddValue("UserDesciption", m_UserDesciption) 'fullserialization
    info.AddValue("Wersja2", VERSION)
  End Sub
#End Region

#Region " Nowe standardowe (Save/Clone/Draw)"
  Public Overrides Sub SaveToXML(ByVal x As XmlWriter)
    x.WriteStartElement("Track")
    SaveToXML_PlanszaTor(x)
    x.WriteEndElement()
  End Sub
  Protected Sub SaveToXML_PlanszaTor(ByVal x As XmlWriter)
    SaveToXML_CellBase(x)
    x.WriteAttributeString("Version2", XmlConvert.ToString(VERSION))
    ' Absent corners and a false collision flag write no attribute, so a single plain line writes
    ' only Corner1a and Corner1b besides the base attributes.
    If Corner1a <> Corners.aaNon Then x.WriteAttributeString("Corner1a", XmlConvert.ToString(Corner1a))
    If Corner1b <> Corners.aaNon Then x.WriteAttributeString("Corner1b", XmlConvert.ToString(Corner1b))
    If Corner2a <> Corners.aaNon Then x.WriteAttributeString("Corner2a", XmlConvert.ToString(Corner2a))
    If Corner2b <> Corners.aaNon Then x.WriteAttributeString("Corner2b", XmlConvert.ToString(Corner2b))
    If IsCollision Then x.WriteAttributeString("IsCollision", XmlConvert.ToString(IsCollision))
  End Sub
  ''' <summary>
  ''' Rebuilds the cell through the constructors, using the two-line one when a second line exists,
  ''' so IsCollision comes from the crossing test rather than from this instance.
  ''' </summary>
  Public Overrides Function Clone() As CellBase
    If _Rog2a = Corners.aaNon Then Return New PlanszaTor(_Rog1a, _Rog1b)
    Return New PlanszaTor(_Rog1a, _Rog1b, _Rog2a, _Rog2b)
  End Function
  Public Overrides Sub HandleOnDraw(ByVal par As Sheet_DrawParam, ByVal wnetrze As Rectangle, ByVal keyName As String)
    ' When a Block is attached it draws the cell, and the plain lines are skipped.
    If Not Block Is Nothing Then
      Block.Rysuj(Me, par, wnetrze)
      Exit Sub
    End If

    Rysuj_Kreska(par, wnetrze, _Rog1a, _Rog1b, False, Rysuj_Kreska_Tryb.PrzezSrodek)
    If _Rog2a <> Corners.aaNon Then Rysuj_Kreska(par, wnetrze, _Rog2a, _Rog2b, False, Rysuj_Kreska_Tryb.PrzezSrodek)
  End Sub
#End Region

#Region " Przejścia "
  ''' <summary>Czy jest jakiekolwiek wyjście?</summary>
  Public Overrides Function Chodzenie_CzyJestWejscie(ByVal kierunekZ As Corners) As Boolean
    ' Any of the up to four line ends accepts an entry; the aaNon guard keeps a request for aaNon
    ' from matching the empty second line.
    If Me.Corner1a = kierunekZ OrElse Me.Corner1b = kierunekZ Then Return True
    If Me.Corner2a <> Corners.aaNon Then
      If Me.Corner2a = kierunekZ OrElse Me.Corner2b = kierunekZ Then Return True
    End If

    Return False
  End Function
  ''' <summary>Przejdź na wyjście</summary>
  Public Overrides Function Chodzenie_ZWejDoWyjscia(ByVal KierunekZ As Corners, ByRef ElementWyjscia As CellBase,
                                                    ByRef KierunekDo As Corners) As Boolean
    ' Entering at one end of a line exits at the other end of that same line, still in this cell;
    ' entering a Top-Bottom cell at Bottom gives KierunekDo = Top. Lines never join each other, so
    ' a crossing always goes straight through.
    If Me.Corner1a = KierunekZ Then
      KierunekDo = Me.Corner1b
      ElementWyjscia = Me
      Return True
    ElseIf Me.Corner1b = KierunekZ Then
      KierunekDo = Me.Corner1a
      ElementWyjscia = Me
      Return True
    ElseIf Me.Corner2a <> Corners.aaNon Then
      If Me.Corner2a = KierunekZ Then
        KierunekDo = Me.Corner2b
        ElementWyjscia = Me
        Return True
      ElseIf Me.Corner2b = KierunekZ Then
        KierunekDo = Me.Corner2a
        ElementWyjscia = Me
        Return True
      End If
    End If

    Return False
  End Function
  Public Overrides Function Chodzenie_ZWejDoWieluWyjsc(ByVal KierunekZ As Corners, ByRef ElementWyjscia As CellBase,
                                                       ByRef kierunkiDo() As Chodzenie_ZWejDoWieluWyjsc_Kierunki,
                                                       ByVal TylkoDostepna As Boolean) As Boolean
    ' Same mapping as Chodzenie_ZWejDoWyjscia, returned as a one-element array because a straight
    ' line never branches.
    If Me.Corner1a = KierunekZ Then
      ReDim kierunkiDo(0)
      kierunkiDo(0).KierunekDo = Me.Corner1b
      ElementWyjscia = Me
      Return True
    ElseIf Me.Corner1b = KierunekZ Then
      ReDim kierunkiDo(0)
      kierunkiDo(0).KierunekDo = Me.Corner1a
      ElementWyjscia = Me
      Return True
    ElseIf Me.Corner2a <> Corners.aaNon Then
      If Me.Corner2a = KierunekZ Then
        ReDim kierunkiDo(0)
        kierunkiDo(0).KierunekDo = Me.Corner2b
        ElementWyjscia = Me
        Return True
      ElseIf Me.Corner2b = KierunekZ Then
        ReDim kierunkiDo(0)
        kierunkiDo(0).KierunekDo = Me.Corner2a
        ElementWyjscia = Me
        Return True
      End If
    End If

    Return False
  End Function
  ''' <summary>Czy chcemy do przejść MOZEMY?</summary>
  Public Overrides Function Ruch_CzyWolneKonce(ByVal KierunekZ As Corners, ByVal KierunekDo As Corners) As Boolean
    ' The base check for the requested ends comes first. Only a colliding centre crossing adds a
    ' second check: the other line's ends must also pass, and which line counts as the other
    ' depends on KierunekZ. For example, entering a colliding Top-Bottom/Right-Left cell at Top
    ' also checks Right and Left.
    If Not MyBase.Ruch_CzyWolneKonce(KierunekZ, KierunekDo) Then Return False
    If Not JestSkrzyzowanie() Then Return True
    If Not IsCollision Then Return True

    If KierunekZ = _Rog1a Or KierunekZ = _Rog1b Then
      Return MyBase.Ruch_CzyWolneKonce(_Rog2a, _Rog2b)
    End If
    Return MyBase.Ruch_CzyWolneKonce(_Rog1a, _Rog1b)
  End Function
#End Region

End Class
