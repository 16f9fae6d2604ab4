' Models a dead-end track cell with a single corner. It draws half a line from that corner plus a
' short crossbar, and it accepts an entry at that corner. It offers no exit, so a walk that
' reaches it stops. The corner is the only value it adds to the binary stream, XML and clones.
Imports System.Xml
Imports System.Drawing
Imports System.Runtime.Serialization
Imports System.Security.Permissions

''' <summary>Pole toru z pojedynczą kreseczką kończącą</summary>
<Serializable()> _
Public Class PlanszaTorKoniec
  Inherits CellBase

#Region " Właściwości "
  Private _Rog As Corners
  Public ReadOnly Property Corner() As Corners
    Get
      Return _Rog
    End Get
  End Property
#End Region

#Region " Nowy obiekt "
  Public Sub New(ByVal rog As Corners)
    _Rog = rog
  End Sub
#End Region
#Region " Serializacja "
  Const VERSION As Integer = 1
  Protected Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
    MyBase.New(info, context)
    ' A version 1 stream holds only the corner besides the base data.
    _Rog = CType(info.GetInt32("Rog"), Corners)
  End Sub
  <SecurityPermission(SecurityAction.Demand, SerializationFormatter:=True)> _
  Public Overrides Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext)
    MyBase.GetObjectData(info, context)
    info.AddValue("Wersja2", VERSION)
    info.AddValue("Rog", CType(_Rog, Integer)) 'fullserialization
  End Sub
#End Region

#Region " Nowe standardowe (Save/Clone/Draw)"
  Public Overrides Sub SaveToXML(ByVal x As XmlWriter)
    x.WriteStartElement("EndTrack")
    SaveToXML_CellBase(x)
    x.WriteAttributeString("Version2", XmlConvert.ToString(VERSION))
    ' The corner is always written, even when it is aaNon.
    x.WriteAttributeString("Corner", XmlConvert.ToString(Corner))
    x.WriteEndElement()
  End Sub
  Public Overrides Function Clone() As CellBase
    Return New PlanszaTorKoniec(_Rog)
  End Function
  ''' <summary>Rysuj kreseczkę</summary>
  Public Overrides Sub HandleOnDraw(ByVal par As Sheet_DrawParam, ByVal wnetrze As Rectangle, ByVal keyName As String)
    ' The half line is drawn first, then a crossbar is drawn across it.
    Rysuj_PolKreski(par, wnetrze, _Rog)

    Dim x, y As Integer
    Dim wsp(1) As Point

    Dim ofset As Integer = 0
    ' Even-valued corners pull the crossbar in by HalfLineWidth. For example, with width 40 and
    ' HalfLineWidth 2, an odd corner uses the distance argument 20 and an even one uses 18, with
    ' ±6 as the other offset in both cases.
    If Me.Corner Mod 2 = 0 Then
      ofset = par.HalfLineWidth
    End If

    ' The two calls differ only in the sign of the first offset, giving the crossbar's two
    ' mirrored endpoints.
    Rog2Point2(_Rog, wnetrze, x, y, 3 * par.HalfLineWidth, wnetrze.Width \ 2 - ofset)
    wsp(0).X = x : wsp(0).Y = y
    Rog2Point2(_Rog, wnetrze, x, y, -3 * par.HalfLineWidth, wnetrze.Width \ 2 - ofset)
    wsp(1).X = x : wsp(1).Y = y

    Using pioro As New Pen(Color.Black, par.HalfLineWidth)
      par.g.DrawLine(pioro, wsp(0), wsp(1))
    End Using
  End Sub
#End Region

#Region " Przejścia "
  ''' <summary>Czy jest jakiekolwiek wyjście?</summary>
  Public Overrides Function Chodzenie_CzyJestWejscie(ByVal kierunekZ As Corners) As Boolean
    ' Entry is accepted only at the single corner, so the cell counts as connected there.
    If Corner = kierunekZ Then Return True

    Return False
  End Function
  ''' <summary>Przejdź na wyjście</summary>
  Public Overrides Function Chodzenie_ZWejDoWyjscia(ByVal KierunekZ As Corners, ByRef ElementWyjscia As CellBase,
                                                    ByRef KierunekDo As Corners) As Boolean

    ' No exit exists, so the ByRef outputs are left unchanged and a walk ends here.
    Return False
  End Function
  Public Overrides Function Chodzenie_ZWejDoWieluWyjsc(ByVal KierunekZ As Corners, ByRef ElementWyjscia As CellBase,
                                                       ByRef kierunkiDo() As Chodzenie_ZWejDoWieluWyjsc_Kierunki,
                                                       ByVal TylkoDostepna As Boolean) As Boolean

    Return False
  End Function
#End Region

End Class
