''' <summary>
''' Holds an ordered list of RouteNodes for one DccEngine, each node being a layout cell with an
''' entry corner and an exit corner, and builds such lists by walking from a cell to its neighbour,
''' starting at the last node. A non-temporary route registers itself in its engine's m_Routes and
''' marks the engine dirty when its engine or name changes. Temporary routes are used as search
''' candidates, clones and pieces, and touch neither. CreateToBlock walks straight on to the next
''' block end where the walk stops, while CreateToCell and CreateToMultiCells either follow stored
''' routes through the last cell, checking each step against the live layout, or grow temporary
''' clones round by round, forking at cells with several exits, until a target cell and entry corner
''' is met. The searches share state through the Szukanie_ fields and depend on the RouteNode
''' constructor appending each new node to the route passed to it.
''' </summary>
<Serializable()> Public Class Route
    Implements Runtime.Serialization.ISerializable

#Region "Pola"
    ''' <summary>
    ''' Fixed at construction. When True, the route is never added to the engine's m_Routes and
    ''' SetDirty never marks the engine, so candidates and clones can be built and discarded without
    ''' touching the engine's saved state.
    ''' </summary>
    Public ReadOnly IsTemporary As Boolean
    Private m_Engine As DccEngine
    ''' <summary>
    ''' Starts as the resource default name. The deserializing constructor keeps this default for
    ''' data written before version 3, which carries no name.
    ''' </summary>
    Private m_Name As String = My.Resources.Route_DefaultName
    ''' <summary>
    ''' Created with the route as its owner. The deserializing constructor replaces it wholesale.
    ''' </summary>
    Friend m_Nodes As New RouteNode_List(Me)
    ''' <summary>
    ''' Moving a route to another engine first empties its node list. It then moves the registration
    ''' from the old engine's m_Routes to the new one (non-temporary routes only) and marks the new
    ''' engine dirty. Assigning the same engine again does nothing. Setting Nothing unregisters the
    ''' route, and because SetDirty then finds no engine, nothing is marked.
    ''' </summary>
    Public Property Engine() As DccEngine
        Get
            Return m_Engine
        End Get
        Set(ByVal Value As DccEngine)
            If Value IsNot m_Engine Then
                If m_Engine IsNot Nothing Then
                    Nodes.Clear()
                    If Not IsTemporary Then m_Engine.m_Routes.Remove(Me)
                End If
                m_Engine = Value
                If m_Engine IsNot Nothing AndAlso Not IsTemporary Then
                    m_Engine.m_Routes.Add(Me)
                End If
                ' Runs after m_Engine has changed, so it is the new engine that gets marked.
                SetDirty()
            End If
        End Set
    End Property
    ''' <summary>
    ''' A rename marks the engine dirty only when the text really differs. While there is no engine
    ''' yet, nothing is marked.
    ''' </summary>
    Public Property Name() As String
        Get
            Return m_Name
        End Get
        Set(ByVal Value As String)
            If Value <> m_Name Then
                m_Name = Value
                SetDirty()
            End If
        End Set
    End Property

    Public ReadOnly Property Nodes() As RouteNode_List
        Get
            Return m_Nodes
        End Get
    End Property

    ''' <summary>
    ''' Per-search counter used by CreateToCell. On a fork clone or a stored route it holds the
    ''' rounds left to wait before walking again. On the searching route it holds the preference of
    ''' the last main exit taken, which decides whether a walk pauses.
    ''' </summary>
    Friend Szukanie_Preferencja As Integer
    ''' <summary>
    ''' Sum of exit preferences collected along a route during CreateToMultiCells. The searches
    ''' reset it to 0 on each stored route they start following, and every Clone overload copies it
    ''' to the new route.
    ''' </summary>
    Public Szukanie_SumaPreferencji As Integer

    Public Event Zwrotnica_ZmienionoStan(ByVal el As RouteNode)
    ''' <summary>
    ''' Raises Zwrotnica_ZmienionoStan first. It then rebuilds the route from the changed node
    ''' onward, but only for a temporary route that is the engine's Routes_Highlighted and whose
    ''' first node sits on a cell with a block. Index must be above zero because the rebuild starts
    ''' from the node before el. That node's cell and LeaveCorner go to CreateToBlock without
    ''' re-adding the node, with collision stop on. For an el not in the list (-1) or at index 0,
    ''' nothing is rebuilt.
    ''' </summary>
    Public Overridable Sub Zwrotnica_OnZmienionoStan(ByVal el As RouteNode)
        RaiseEvent Zwrotnica_ZmienionoStan(el)
        If IsTemporary AndAlso Engine IsNot Nothing AndAlso Engine.Routes_Highlighted Is Me AndAlso Nodes.Count > 0 AndAlso Nodes(0).Cell IsNot Nothing AndAlso Nodes(0).Cell.Block IsNot Nothing Then
            Dim Index As Integer = m_Nodes.IndexOf(el)
            If Index > 0 Then
                ' With True, DeleteToEnd removes el as well, so the node at Index - 1 becomes the
                ' last one and the rebuild grows from it.
                DeleteToEnd(el, True)
                el = m_Nodes(Index - 1)
                CreateToBlock(el.Cell, el.LeaveCorner, False, True)
            End If
        End If
    End Sub

#End Region

#Region "Creator"

    ''' <summary>
    ''' With no engine set, the route is neither registered nor able to mark anything dirty until
    ''' Engine is assigned.
    ''' </summary>
    Public Sub New(ByVal Tymczasowy As Boolean)
        IsTemporary = Tymczasowy
    End Sub
    ''' <summary>
    ''' Assigning through the Engine property, not m_Engine, registers a non-temporary route and
    ''' marks its engine dirty.
    ''' </summary>
    Public Sub New(ByVal Tymczasowy As Boolean, ByVal Engine As DccEngine)
        IsTemporary = Tymczasowy
        Me.Engine = Engine
    End Sub
    Public Sub New(ByVal Tymczasowy As Boolean, ByVal Engine As DccEngine, ByVal NewName As String)
        IsTemporary = Tymczasowy
        ' Name is set while m_Engine is still Nothing, so the rename alone marks nothing. The
        ' Engine assignment that follows does the registration and the dirty mark.
        Name = NewName
        Me.Engine = Engine
    End Sub
#Region "Serialization"
    ''' <summary>
    ''' Restores the engine, the nodes and, from version 3 on, the name straight into the fields.
    ''' The Engine setter is bypassed, so the route is not added to m_Routes, no dirty mark is made,
    ''' and IsTemporary stays False.
    ''' </summary>
    Protected Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
        Dim Wer As Integer = info.GetInt32("Wersja")
        m_Engine = info.GetValue("Engine", GetType(DccEngine))
        m_Nodes = info.GetValue("Elementy", GetType(RouteNode_List))
        If Wer >= 3 Then
            m_Name = info.GetString("Name")
        End If
    End Sub
    ''' <summary>
    ''' Writes the four keys the deserializing constructor reads. The version written is the
    ''' constant 3, so data from this method always has its name restored.
    ''' </summary>
    <Security.Permissions.SecurityPermission(Security.Permissions.SecurityAction.Demand, SerializationFormatter:=True)> Public Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext) Implements System.Runtime.Serialization.ISerializable.GetObjectData
        info.AddValue("Engine", m_Engine)
        info.AddValue("Elementy", m_Nodes, GetType(RouteNode_List))
        info.AddValue("Name", m_Name)
        info.AddValue("Wersja", 3)
    End Sub
#End Region

#End Region


    ''' <summary>
    ''' Keeps both the current temporariness and the current name.
    ''' </summary>
    Public Function Clone() As Route
        Return Clone(IsTemporary)
    End Function
    Public Function Clone(ByVal Tymczasowy As Boolean) As Route
        Return Clone(Tymczasowy, Name)
    End Function
    ''' <summary>
    ''' Builds a route on the same engine with a copy of each node's cell and corners. The new
    ''' RouteNode objects are never stored in a variable, so the copy relies on the RouteNode
    ''' constructor appending each node to NewR. Szukanie_SumaPreferencji is copied but
    ''' Szukanie_Preferencja is not. A non-temporary clone registers itself with the engine through
    ''' the constructor.
    ''' </summary>
    Public Function Clone(ByVal Tymczasowy As Boolean, ByVal NewName As String) As Route
        Dim NewR As New Route(Tymczasowy, Engine, NewName)
        NewR.Szukanie_SumaPreferencji = Szukanie_SumaPreferencji
        For Each Elem As RouteNode In m_Nodes
            Dim RN As New RouteNode(NewR, Elem.Cell, Elem.EnterCorner, Elem.LeaveCorner)
        Next
        Return NewR
    End Function

    ''' <summary>
    ''' Copies the inclusive span from Pierwszy through Ostatni, both matched by reference. If
    ''' Pierwszy is never met, or Ostatni is not met at or after it, ArgumentException is thrown.
    ''' Example: for nodes A, B, C, D, passing B and C gives a route of B, C. Passing C and B stops
    ''' the scan at B before anything is copied, so it throws. Passing the same node twice gives a
    ''' one-node route.
    ''' </summary>
    Public Function Clone(ByVal Tymczasowy As Boolean, ByVal Pierwszy As RouteNode, ByVal Ostatni As RouteNode) As Route
        Dim NewR As New Route(Tymczasowy, Engine)
        NewR.Szukanie_SumaPreferencji = Szukanie_SumaPreferencji
        NewR.Name = Name
        Dim WDol As Boolean = False
        Dim WDoKon As Boolean = False
        For Each Elem As RouteNode In m_Nodes
            If Elem Is Pierwszy Then WDol = True
            If WDol Then
                Dim RN As New RouteNode(NewR, Elem.Cell, Elem.EnterCorner, Elem.LeaveCorner)
            End If
            If Elem Is Ostatni Then
                WDoKon = True
                Exit For
            End If
        Next
        If Not WDol OrElse Not WDoKon Then Throw New ArgumentException("First or Last argument wrong!")
        Return NewR
    End Function

    ''' <summary>
    ''' Replaces r's nodes with copies of this route's nodes and leaves r's name, engine and sums
    ''' unchanged. Passing this route itself clears the list before it is read, leaving it empty.
    ''' </summary>
    Public Sub CopyNodesTo(ByVal r As Route)
        r.Nodes.Clear()
        For Each n As RouteNode In m_Nodes
            Dim rn As New RouteNode(r, n.Cell, n.EnterCorner, n.LeaveCorner)
        Next
    End Sub

    ''' <summary>
    ''' Equal means the same engine object plus nodes that match pairwise in order under
    ''' RouteNode.IsEqualTo. Names and preference sums are not compared.
    ''' </summary>
    Public Function IsEqualTo(ByVal r As Route) As Boolean
        If r Is Nothing Then Return False
        If Engine IsNot r.Engine Then Return False
        If Nodes.Count <> r.Nodes.Count Then Return False
        For t As Integer = 0 To Nodes.Count - 1
            If Not Nodes(t).IsEqualTo(r.Nodes(t)) Then Return False
        Next
        Return True
    End Function

    ''' <summary>
    ''' Asks each node, in list order, to refresh its own highlight state.
    ''' </summary>
    Public Sub Highlighted_Update()
        For Each Rn As RouteNode In Nodes
            Rn.Highlighted_Update()
        Next
    End Sub

    ''' <summary>
    ''' Extends the route one neighbouring cell at a time, starting from PoprzElem and leaving it by
    ''' WKierunku. It returns True only on reaching a block end whose opposite end has DontStopOnEnd
    ''' False. Each cell reached is appended before the checks that may end the walk, so after a
    ''' False return the nodes already appended stay in the route. With DodajStartowy, the start
    ''' cell is added first with no entry corner.
    ''' </summary>
    Public Function CreateToBlock(ByVal PoprzElem As CellBase, ByVal WKierunku As Corners, ByVal DodajStartowy As Boolean, ByVal StopOnCollision As Boolean) As Boolean
        Dim WKierunkuSąsiada As Corners
        Dim WKierunkuGrafElem As Corners
        If DodajStartowy Then
            Dim Nowy As New RouteNode(Me, PoprzElem, Corners.aaNon, WKierunku)
        End If
        Do
            Dim SąsiadElem As CellBase = Nothing
            ' GetNeighbourCell fills in the next cell and the corner it is entered by. Having no
            ' neighbour ends the walk with False.
            If Not PoprzElem.GetNeighbourCell(WKierunku, SąsiadElem, WKierunkuSąsiada, True) Then GoTo NieMaDrogi
            ' A cell with no way through from this entry gets exit aaNon. So does a cell whose
            ' Ruch_CzyWolneKonce check fails when StopOnCollision is set. The node is still
            ' appended, and the aaNon check further down then ends the walk.
            If Not SąsiadElem.Chodzenie_ZWejDoWyjscia(WKierunkuSąsiada, SąsiadElem, WKierunkuGrafElem) Then WKierunkuGrafElem = Corners.aaNon
            If StopOnCollision AndAlso Not SąsiadElem.Ruch_CzyWolneKonce(WKierunkuSąsiada, WKierunkuGrafElem) Then WKierunkuGrafElem = Corners.aaNon
            ' Refuses to revisit a cell through a corner this route already uses there, as entry
            ' or exit. Without this check the walk could circle a loop of track forever.
            For Each Elem As RouteNode In m_Nodes
                If Elem.Cell Is SąsiadElem Then
                    If Elem.EnterCorner = WKierunkuSąsiada OrElse Elem.LeaveCorner = WKierunkuSąsiada OrElse Elem.EnterCorner = WKierunkuGrafElem OrElse Elem.LeaveCorner = WKierunkuGrafElem Then
                        Return False
                    End If
                End If
            Next
            Dim NoweRN As New RouteNode(Me, SąsiadElem, WKierunkuSąsiada, WKierunkuGrafElem)
            Dim BlEnd As Block.BlockEnds
            ' A cell in a block must pass IsFree(False) and must be an end of the block for this
            ' entry. 1 - BlEnd maps end 0 to 1 and 1 to 0. If that opposite end does not pass
            ' through, the route stops here with True. Otherwise the walk jumps to the far end,
            ' adds a node there with the same corners, and continues from it in the exit direction
            ' found at the near end.
            If SąsiadElem.Block IsNot Nothing Then
                If Not SąsiadElem.Block.IsFree(False) Then
                    Return False
                End If
                If Not SąsiadElem.Block.IsBlockEnd(SąsiadElem, WKierunkuSąsiada, BlEnd) Then Return False
                If Not SąsiadElem.Block.DontStopOnEnd(1 - BlEnd) Then Return True
                SąsiadElem = SąsiadElem.Block.CellEnd(1 - BlEnd)
                Dim NoweRN2 As New RouteNode(Me, SąsiadElem, WKierunkuSąsiada, WKierunkuGrafElem)
            End If
            ' Checked after the block step, so a refused exit ends the walk with its aaNon node
            ' left in place.
            If WKierunkuGrafElem = Corners.aaNon Then Return False
            PoprzElem = SąsiadElem
            WKierunku = WKierunkuGrafElem
        Loop
NieMaDrogi:
        Return False
    End Function

    ''' <summary>
    ''' Cursor for following a stored route: r is the route, i is the index of the node reached so
    ''' far, and start is the index where following began. CreateToCell uses start to know which
    ''' nodes to copy.
    ''' </summary>
    Private Class OneRoute
        Public r As Route
        Public i As Integer
        Public start As Integer
    End Class
    ''' <summary>
    ''' One search target: a cell and the corner by which the route must enter it.
    ''' </summary>
    Public Structure CreateToMultiCells_DestinationCells
        Public DocelowyElement As CellBase
        Public ZKierunku As Corners
    End Structure
    ''' <summary>
    ''' Adds to Wynik each route found from this route's last cell to any of the targets. Stored
    ''' routes whose first node lies on that cell are followed as recorded. Only when there are none
    ''' does a fresh search run on temporary clones, so only one of the two phases does any work.
    ''' Wynik receives the candidate or stored route objects themselves, not copies. This route's
    ''' own nodes are not changed.
    ''' </summary>
    Public Function CreateToMultiCells(ByVal ElementyDocelowe() As CreateToMultiCells_DestinationCells, ByVal Wynik As List(Of Route)) As Boolean
        ' The search starts from the last node, so an empty route cannot be searched.
        If Nodes.Count = 0 Then Throw New NotSupportedException(My.Resources.EnginePassage_FindTo_NoEmpty)

        Dim Szukane As New List(Of OneRoute)
        ' A node that is missing from its own route's list is logged as an error and skipped.
        ' Nodes at any index other than 0 are ignored, since only routes that start on this cell
        ' qualify.
        For Each RN As RouteNode In DirectCast(Nodes(Nodes.Count - 1), RouteNode).Cell.RouteNodes
            Dim nr As Integer = RN.Route.Nodes.IndexOf(RN)
            If nr < 0 Then
                Engine.Log.Send("Route: " & RN.Route.Name & " has invalide list of nodes, recreate it!", CydaRio.ILog.MessageType.Error)
            ElseIf nr = 0 Then
                Dim nowy As New OneRoute
                nowy.i = nr
                nowy.r = RN.Route
                nowy.r.Szukanie_SumaPreferencji = 0
                Szukane.Add(nowy)
            End If
        Next

        ' Reached only when no stored route starts on the last cell. The search then grows
        ' temporary clones instead.
        If Szukane.Count = 0 Then
            'Nie ma żadnej możliwość dojechać od jednego przebiegu z pozostałymi

            Dim tmpPrzg As New List(Of Route)
            ' A one-node route on a turntable with no entry corner has no fixed way out yet. One
            ' clone is made for each corner the turntable reports, each using that corner as its
            ' exit.
            If Nodes.Count = 1 AndAlso TypeOf DirectCast(Nodes(0), RouteNode).Cell Is Turntable AndAlso DirectCast(Nodes(0), RouteNode).EnterCorner = Corners.aaNon Then
                Dim T1 As Turntable = DirectCast(DirectCast(Nodes(0), RouteNode).Cell, Turntable)
                For Each oCorner As Turntable.CornerInfo In T1.GetAllCorners
                    Dim T2 As Route = Clone(True)
                    DirectCast(T2.Nodes(0), RouteNode).LeaveCorner = oCorner.Corner
                    tmpPrzg.Add(T2)
                Next
            Else
                'Dodawanie najlepszy przebieg do tymczasowej listy - jedynego przebiegu do jechania
                tmpPrzg.Add(Clone(True))
            End If

            ' Rounds visit candidates from the end of the list backward, so removing the current
            ' one with RemoveAt(i), or appending fork clones, never shifts an index still to be
            ' visited. Clones added during a round are first walked in the next round. A candidate
            ' stays listed only when it paused at a switch or a fork. The loop ends when no
            ' candidates remain.
            Do While tmpPrzg.Count > 0
                For i As Integer = tmpPrzg.Count - 1 To 0 Step -1
                    Dim DaneDoJazdy As Route = tmpPrzg(i)
                    Dim OstatnioRouteNode As RouteNode = DaneDoJazdy.Nodes(DaneDoJazdy.Nodes.Count - 1)
                    Dim DaneDoJazdy_Element As CellBase = OstatnioRouteNode.Cell
                    Dim DaneDoJazdy_jeszczeJazda As Boolean = True
                    Dim DaneDoJazdy_Kierunek As Corners = OstatnioRouteNode.LeaveCorner
                    Dim DaneDoJazdy_WyjechanoZBloku As Boolean = False

NastępnyZElementu:
                    ' After True, the two variables stand for the neighbour cell and the corner it
                    ' is entered by. Each jump back to NastępnyZElementu takes one more step from
                    ' there.
                    If CellBase.GetNeighbourCell(DaneDoJazdy_Element, DaneDoJazdy_Kierunek) Then
                        '-------------------------------------------------------------------------------Na sąsiednim elemęcie jestem
                        'Czy dojechałem do wyszukiwanego końca?
                        For j As Integer = 0 To UBound(ElementyDocelowe)
                            ' Reaching a target ends this candidate: a final node with no exit is
                            ' appended and the candidate goes into Wynik.
                            If DaneDoJazdy_Element Is ElementyDocelowe(j).DocelowyElement AndAlso DaneDoJazdy_Kierunek = ElementyDocelowe(j).ZKierunku Then
                                'Dojechałem do jakiś wyszukiwanego końca - kopiuję przebieg do docelowego Routs'a a tmp kasuję - bo już więcej w nim nowego do znalezienia nie ma sensu
                                Dim RN As New RouteNode(DaneDoJazdy, DaneDoJazdy_Element, DaneDoJazdy_Kierunek, Corners.aaNon)
                                Wynik.Add(DaneDoJazdy)
                                DaneDoJazdy_jeszczeJazda = False
                                GoTo NieJadę
                            End If
                        Next
                        'Czy w końcu jestem w bloku? (I wiem czy muszę szukać wyjścia z bloku)
                        Dim KoniecBloku As Block.BlockEnds
                        ' A block cell must be the end entered in this direction, its far end must
                        ' pass through, and the block must be free, or the candidate is dropped.
                        ' The jump to the far end happens only after the node for this end has
                        ' been added further down.
                        If DaneDoJazdy_Element.Block IsNot Nothing Then
                            If Not DaneDoJazdy_Element.Block.IsBlockEnd(DaneDoJazdy_Element, DaneDoJazdy_Kierunek, KoniecBloku) Then
                                DaneDoJazdy_jeszczeJazda = False
                                GoTo NieJadę
                            End If
                            If Not DaneDoJazdy_Element.Block.DontStopOnEnd(1 - KoniecBloku) Then
                                DaneDoJazdy_jeszczeJazda = False
                                GoTo NieJadę
                            End If
                            If Not DaneDoJazdy_Element.Block.IsFree(True) Then
                                DaneDoJazdy_jeszczeJazda = False
                                GoTo NieJadę
                            End If
                            DaneDoJazdy_WyjechanoZBloku = True
                        End If

                        'Sprawdzenie czy jest możliwy ENTER do tego elementu
                        If Not DaneDoJazdy_Element.Ruch_CzyWolneKonce(DaneDoJazdy_Kierunek, Corners.aaNon) Then
                            DaneDoJazdy_jeszczeJazda = False
                            GoTo NieJadę
                        End If

                        'Kolejny element i nowy kierunek ruchu
                        Dim GK() As CellBase.Chodzenie_ZWejDoWieluWyjsc_Kierunki = Nothing
                        ' GK lists the ways out for this entry. GK(0) continues this candidate,
                        ' and each further entry may fork off a clone.
                        If Not DaneDoJazdy_Element.Chodzenie_ZWejDoWieluWyjsc(DaneDoJazdy_Kierunek, DaneDoJazdy_Element, GK, True) Then
                            DaneDoJazdy_jeszczeJazda = False
                            GoTo NieJadę
                        End If
                        'Czy dany element był już przedtem używany
                        For Each Elem As RouteNode In DaneDoJazdy.Nodes
                            ' Loop guard against this candidate's own nodes. Entering a cell
                            ' through a corner already used on it, or a cell where any possible
                            ' exit corner is already used, drops the candidate.
                            If Elem.Cell Is DaneDoJazdy_Element Then
                                If Elem.EnterCorner = DaneDoJazdy_Kierunek Or Elem.LeaveCorner = DaneDoJazdy_Kierunek Then
                                    'Był na wjeździe lub wyjeździe
                                    DaneDoJazdy_jeszczeJazda = False
                                    GoTo NieJadę
                                End If
                                For NrWyjazdu As Integer = 0 To UBound(GK)
                                    Dim KieDoZwr As Corners = GK(NrWyjazdu).KierunekDo
                                    If Elem.EnterCorner = KieDoZwr Or Elem.LeaveCorner = KieDoZwr Then
                                        'Był na jakikolwiek wyjeździe
                                        DaneDoJazdy_jeszczeJazda = False
                                        GoTo NieJadę
                                    End If
                                Next
                            End If
                        Next

                        'Dodanie zwrotek
                        For k As Integer = 1 To UBound(GK)
                            ' Each alternative exit with a non-negative preference and a free path
                            ' becomes a clone of the route so far, plus a node leaving by that
                            ' exit, with the preference added to the clone's sum. Clones are taken
                            ' before the main exit is checked, so they survive even if the main
                            ' exit is then refused.
                            If GK(k).Preferencja >= 0 AndAlso DaneDoJazdy_Element.Ruch_CzyWolneKonce(DaneDoJazdy_Kierunek, GK(k).KierunekDo) Then
                                Dim WD As Route = DaneDoJazdy.Clone(True)
                                WD.Szukanie_SumaPreferencji += GK(k).Preferencja
                                tmpPrzg.Add(WD)
                                Dim RN As New RouteNode(WD, DaneDoJazdy_Element, DaneDoJazdy_Kierunek, GK(k).KierunekDo)
                            End If
                        Next

                        'Dodanie kolejnego odcinka do aktualnego przebiegu
                        If GK(0).Preferencja < 0 Then
                            'próbujemy wjeżdżać na zablokowaną zwrotnicę
                            DaneDoJazdy_jeszczeJazda = False
                            GoTo NieJadę
                        End If
                        ' Preferences add up along the walk. For example, taking exits with
                        ' preference 0, 2 and 1 in turn leaves a sum of 3.
                        DaneDoJazdy.Szukanie_SumaPreferencji += GK(0).Preferencja
                        If Not DaneDoJazdy_Element.Ruch_CzyWolneKonce(DaneDoJazdy_Kierunek, GK(0).KierunekDo) Then
                            'próbujemy wjeżdżać w elemęt gdzie coś stoi
                            DaneDoJazdy_jeszczeJazda = False
                            GoTo NieJadę
                        End If
                        Dim RN2 As New RouteNode(DaneDoJazdy, DaneDoJazdy_Element, DaneDoJazdy_Kierunek, GK(0).KierunekDo)

                        ' After leaving through a block end, the walk moves to the block's far end
                        ' and records it as another node with the same entry and exit corners.
                        ' Stepping then continues from the far end.
                        If DaneDoJazdy_WyjechanoZBloku Then
                            'Jestem na wyjściu bloku i chcę wyjechać ze z niego
                            If Not DaneDoJazdy_Element.Block.IsBlockEnd(DaneDoJazdy_Element, DaneDoJazdy_Kierunek, KoniecBloku) Then
                                Throw New ApplicationException("Internal error: Can't check direction throw block!")
                            End If
                            DaneDoJazdy_Element = DaneDoJazdy_Element.Block.CellEnd(1 - KoniecBloku)
                            Dim RN3 As New RouteNode(DaneDoJazdy, DaneDoJazdy_Element, DaneDoJazdy_Kierunek, GK(0).KierunekDo)
                        End If
                        DaneDoJazdy_WyjechanoZBloku = False

                        'Kontynuacja jazda (lub nie jeśli na zwrotnicę, to staw się pytanie)
                        If TypeOf DaneDoJazdy_Element Is Switch OrElse UBound(GK) > 1 Then
                            'Jeżeli już jest zwrotnica - lub coś dalej po drodze rozwidla się - to czekaj na pytanie
                            DaneDoJazdy_jeszczeJazda = True
                            ' The candidate pauses on a Switch cell, or when the cell offers more
                            ' than two exits (UBound(GK) > 1). A paused candidate stays listed and
                            ' resumes next round from its last node's LeaveCorner. For example, a
                            ' non-switch cell with UBound 1 keeps walking in this round, while
                            ' UBound 2 pauses.
                            GoTo NieJadę
                        Else
                            'Można jechać dalej
                            DaneDoJazdy_Kierunek = GK(0).KierunekDo
                            GoTo NastępnyZElementu
                        End If
                    Else
                        '--------------------------------------------------------------------------------Nawet nie ma sąsiednego elemęta
                        DaneDoJazdy_jeszczeJazda = False
                    End If
NieJadę:
                    ' Only finished or refused candidates are removed. The backward loop keeps i
                    ' pointing at the right entry.
                    If Not DaneDoJazdy_jeszczeJazda Then tmpPrzg.RemoveAt(i)
                Next
            Loop
        End If

        ' Each stored route is followed from its first node. At every step the live layout must
        ' lead to exactly the cell and entry corner the next stored node records, or the route is
        ' dropped. A target counts only when it is the stored route's last node.
        Do While Szukane.Count > 0
            For i As Integer = Szukane.Count - 1 To 0 Step -1
                Dim DaneDoJazdy As OneRoute = Szukane(i)
                Dim DaneDoJazdy_RN As RouteNode = DaneDoJazdy.r.Nodes(DaneDoJazdy.i)
                Dim DaneDoJazdy_Element As CellBase = DaneDoJazdy_RN.Cell
                Dim DaneDoJazdy_jeszczeJazda As Boolean = True
                Dim DaneDoJazdy_Kierunek As Corners = DaneDoJazdy_RN.LeaveCorner
                Dim DaneDoJazdy_WyjechanoZBloku As Boolean = False

NastępnyZElementu2:
                If CellBase.GetNeighbourCell(DaneDoJazdy_Element, DaneDoJazdy_Kierunek) Then
                    '-------------------------------------------------------------------------------Na sąsiednim elemęcie jestem

                    'Czy przemieszczę się o jeden element dalej do przodu?
                    DaneDoJazdy.i += 1
                    ' Moving past the last stored node means the stored route ended without
                    ' reaching a target.
                    If DaneDoJazdy.i >= DaneDoJazdy.r.Nodes.Count Then
                        DaneDoJazdy_jeszczeJazda = False
                        GoTo NieJadę2
                    End If
                    DaneDoJazdy_RN = DaneDoJazdy.r.Nodes(DaneDoJazdy.i)
                    ' The node at the new index must record the cell just reached and the corner
                    ' it was entered by.
                    If Not DaneDoJazdy_Element Is DaneDoJazdy_RN.Cell OrElse DaneDoJazdy_Kierunek <> DaneDoJazdy_RN.EnterCorner Then
                        DaneDoJazdy_jeszczeJazda = False
                        GoTo NieJadę2
                    End If

                    'Czy dojechałem do wyszukiwanego końca?
                    For j As Integer = 0 To UBound(ElementyDocelowe)
                        If DaneDoJazdy_Element Is ElementyDocelowe(j).DocelowyElement AndAlso DaneDoJazdy_Kierunek = ElementyDocelowe(j).ZKierunku AndAlso DaneDoJazdy.i = DaneDoJazdy.r.Nodes.Count - 1 Then
                            'Dojechałem do jakiś wyszukiwanego końca - kopiuję przebieg do docelowego Routs'a a tmp kasuję - bo już więcej w nim nowego do znalezienia nie ma sensu
                            Wynik.Add(DaneDoJazdy.r)
                            DaneDoJazdy_jeszczeJazda = False
                            GoTo NieJadę2
                        End If
                    Next

                    'Czy w końcu jestem w bloku? (I wiem czy muszę szukać wyjścia z bloku)
                    Dim KoniecBloku As Block.BlockEnds
                    ' Unlike the clone search, this walk moves to the block's far end before
                    ' asking for exits, so GK and the exit match are taken at the far end.
                    If DaneDoJazdy_Element.Block IsNot Nothing Then
                        If Not DaneDoJazdy_Element.Block.IsBlockEnd(DaneDoJazdy_Element, DaneDoJazdy_Kierunek, KoniecBloku) Then
                            DaneDoJazdy_jeszczeJazda = False
                            GoTo NieJadę2
                        End If
                        If Not DaneDoJazdy_Element.Block.DontStopOnEnd(1 - KoniecBloku) Then
                            DaneDoJazdy_jeszczeJazda = False
                            GoTo NieJadę2
                        End If
                        If Not DaneDoJazdy_Element.Block.IsFree(True) Then
                            DaneDoJazdy_jeszczeJazda = False
                            GoTo NieJadę2
                        End If
                        DaneDoJazdy_Element = DaneDoJazdy_Element.Block.CellEnd(1 - KoniecBloku)
                        DaneDoJazdy_WyjechanoZBloku = True
                    End If

                    'Sprawdzenie czy jest możliwy ENTER do tego elementu
                    If Not DaneDoJazdy_Element.Ruch_CzyWolneKonce(DaneDoJazdy_Kierunek, Corners.aaNon) Then
                        DaneDoJazdy_jeszczeJazda = False
                        GoTo NieJadę2
                    End If

                    'Kolejny element i nowy kierunek ruchu
                    Dim GK() As CellBase.Chodzenie_ZWejDoWieluWyjsc_Kierunki = Nothing
                    If Not DaneDoJazdy_Element.Chodzenie_ZWejDoWieluWyjsc(DaneDoJazdy_Kierunek, DaneDoJazdy_Element, GK, True) Then
                        DaneDoJazdy_jeszczeJazda = False
                        GoTo NieJadę2
                    End If
                    Dim IndexSzukanej As Integer = -1
                    ' Only the first GK entry whose exit equals the stored node's LeaveCorner is
                    ' considered. It is accepted only with a non-negative preference and a free
                    ' path, and no later entry is tried.
                    For NrWyjazdu As Integer = 0 To GK.GetUpperBound(0)
                        If GK(NrWyjazdu).KierunekDo = DaneDoJazdy_RN.LeaveCorner Then
                            If GK(NrWyjazdu).Preferencja >= 0 Then
                                If DaneDoJazdy_Element.Ruch_CzyWolneKonce(DaneDoJazdy_Kierunek, GK(NrWyjazdu).KierunekDo) Then
                                    IndexSzukanej = NrWyjazdu
                                Else
                                    'Próbujemy wjeżdżać w elemęt gdzie coś stoi
                                End If
                            Else
                                'Próbujemy wjeżdżać na zablokowaną zwrotnicę
                            End If
                            Exit For
                        End If
                    Next
                    If IndexSzukanej < 0 Then
                        DaneDoJazdy_jeszczeJazda = False 'Ani jedna strona druty się nie zgadza z tymi co chcemy (nie idzie z tymi co chcemy!)
                        GoTo NieJadę2
                    End If

                    DaneDoJazdy.r.Szukanie_SumaPreferencji += GK(IndexSzukanej).Preferencja

                    ' A stored route holds one node for each end of a block, so after crossing a
                    ' block the cursor skips the far end's node. Running off the end drops the
                    ' route.
                    If DaneDoJazdy_WyjechanoZBloku Then
                        'Druga strona bloku zawsze jest bezpośrednia kolejnością w Nodes'ach
                        DaneDoJazdy.i += 1
                        If DaneDoJazdy.i >= DaneDoJazdy.r.Nodes.Count Then
                            DaneDoJazdy_jeszczeJazda = False
                            GoTo NieJadę2
                        End If
                    End If
                    DaneDoJazdy_WyjechanoZBloku = False

                    'Kontynuacja jazdy
                    If TypeOf DaneDoJazdy_Element Is Switch Then
                        'Jeżeli już jest zwrotnica - to czekaj na pytanie
                        DaneDoJazdy_jeszczeJazda = True
                        ' Stored routes pause only on Switch cells. The clone search also pauses
                        ' at forks.
                        GoTo NieJadę2
                    Else
                        'Można jechać dalej
                        DaneDoJazdy_Kierunek = GK(IndexSzukanej).KierunekDo
                        GoTo NastępnyZElementu2
                    End If
                Else
                    '--------------------------------------------------------------------------------Nawet nie ma sąsiednego elemęta
                    DaneDoJazdy_jeszczeJazda = False
                End If
NieJadę2:
                If Not DaneDoJazdy_jeszczeJazda Then Szukane.RemoveAt(i)
            Next
        Loop

        ' The count includes results from either phase plus anything Wynik already held on entry,
        ' so a non-empty list passed in gives True.
        Return Wynik.Count > 0
    End Function


    ''' <summary>
    ''' Extends this route so that it enters DocelowyElement by ZKierunku, and returns whether that
    ''' succeeded. Nodes are appended only after a whole path has been chosen, taken from the end of
    ''' a temporary clone or a stored route. If no path is found, the nodes are left as they were.
    ''' Szukanie_Preferencja on this route, on clones and on stored routes is read and written as
    ''' the search goes.
    ''' </summary>
    Public Function CreateToCell(ByVal DocelowyElement As CellBase, ByVal ZKierunku As Corners, Optional ByVal BezZapisanych As Boolean = False) As Boolean
        ' The search starts from the last node, so an empty route cannot be extended.
        If Nodes.Count = 0 Then Throw New NotSupportedException(My.Resources.EnginePassage_FindTo_NoEmpty)

        ' Clones are grown only when no stored route has a node on the last cell, or always with
        ' BezZapisanych (a new route to be stored). Otherwise only stored routes through that cell
        ' are followed, and the part of one after that cell is copied.
        If BezZapisanych OrElse DirectCast(DirectCast(Nodes(Nodes.Count - 1), RouteNode).Cell, CellBase).RouteNodes.Count = 0 Then
            'Wyszukanie dojazdu
            Dim DoJazdy As New List(Of Route)
            ' The search starts from a temporary clone of the whole route. Found paths therefore
            ' begin with a copy of the existing nodes, and their indices line up with Me's.
            DoJazdy.Add(Clone(True))
            Dim DocelowiWydłużeni As Route = Nothing
            Do While DoJazdy.Count > 0
                For i As Integer = DoJazdy.Count - 1 To 0 Step -1
                    Dim DaneDoJazdy As Route = DoJazdy(i)
                    ' Szukanie_Preferencja delays a clone: while it is above 1, it drops by one
                    ' per round instead of walking. Example: a fork clone given 3 waits two rounds
                    ' (3 to 2, then 2 to 1) and walks in the third round after it was made. A
                    ' value of 0 or 1 walks in the very next round. Costlier branches therefore
                    ' lag behind cheaper ones.
                    If DaneDoJazdy.Szukanie_Preferencja > 1 Then
                        DaneDoJazdy.Szukanie_Preferencja -= 1
                    Else
                        Dim DaneDoJazdy_RN As RouteNode = DaneDoJazdy.Nodes(DaneDoJazdy.Nodes.Count - 1)
                        Dim DaneDoJazdy_Element As CellBase = DaneDoJazdy_RN.Cell
                        Dim DaneDoJazdy_jeszczeJazda As Boolean = True
                        Dim DaneDoJazdy_Kierunek As Corners = DaneDoJazdy_RN.LeaveCorner
                        Dim DaneDoJazdy_WyjechanoZBloku As Boolean = False

NastępnyZElementu:
                        If CellBase.GetNeighbourCell(DaneDoJazdy_Element, DaneDoJazdy_Kierunek) Then
                            '-------------------------------------------------------------------------------Na sąsiednim elemęcie jestem
                            'Czy dojechałem do wyszukiwanego końca?
                            If DaneDoJazdy_Element Is DocelowyElement AndAlso DaneDoJazdy_Kierunek = ZKierunku Then
                                'Dojechałem do wyszukiwanego końca - kopiuję przebieg do docelowego Routs'a a tmp kasuję - bo już więcej w nim nowego do znalezienia nie ma sensu
                                Dim RN As New RouteNode(DaneDoJazdy, DaneDoJazdy_Element, DaneDoJazdy_Kierunek, Corners.aaNon)
                                ' The candidate gets a final node with no exit. The shortest such
                                ' candidate by node count is kept, and a later one wins a tie. The
                                ' candidate stays listed, and the search stops once the current
                                ' round is finished.
                                If DocelowiWydłużeni IsNot Nothing Then
                                    If DocelowiWydłużeni.Nodes.Count >= DaneDoJazdy.Nodes.Count Then DocelowiWydłużeni = DaneDoJazdy
                                Else
                                    DocelowiWydłużeni = DaneDoJazdy
                                End If
                                DaneDoJazdy_jeszczeJazda = True
                                GoTo NieJadę
                            End If

                            'Czy w końcu jestem w bloku? (I wiem czy muszę szukać wyjścia z bloku)
                            Dim KoniecBloku As Block.BlockEnds
                            If DaneDoJazdy_Element.Block IsNot Nothing Then
                                If Not DaneDoJazdy_Element.Block.IsBlockEnd(DaneDoJazdy_Element, DaneDoJazdy_Kierunek, KoniecBloku) Then
                                    DaneDoJazdy_jeszczeJazda = False
                                    GoTo NieJadę
                                End If
                                If Not DaneDoJazdy_Element.Block.DontStopOnEnd(1 - KoniecBloku) Then
                                    DaneDoJazdy_jeszczeJazda = False
                                    GoTo NieJadę
                                End If
                                If Not DaneDoJazdy_Element.Block.IsFree(True) Then
                                    DaneDoJazdy_jeszczeJazda = False
                                    GoTo NieJadę
                                End If
                                DaneDoJazdy_WyjechanoZBloku = True
                            End If

                            'Sprawdzenie czy jest możliwy ENTER do tego elementu
                            If Not DaneDoJazdy_Element.Ruch_CzyWolneKonce(DaneDoJazdy_Kierunek, Corners.aaNon) Then
                                DaneDoJazdy_jeszczeJazda = False
                                GoTo NieJadę
                            End If

                            'Kolejny element i nowy kierunek ruchu
                            Dim GK() As CellBase.Chodzenie_ZWejDoWieluWyjsc_Kierunki = Nothing
                            If Not DaneDoJazdy_Element.Chodzenie_ZWejDoWieluWyjsc(DaneDoJazdy_Kierunek, DaneDoJazdy_Element, GK, True) Then
                                DaneDoJazdy_jeszczeJazda = False
                                GoTo NieJadę
                            End If
                            'Czy dany element był już przedtem używany
                            For j As Integer = 0 To DoJazdy.Count - 1
                                ' Loop guard across all live candidates, this one included: a cell
                                ' corner used by any candidate's nodes drops the current
                                ' candidate. This stops a cell corner already claimed by another
                                ' branch from being explored again.
                                For Each Elem As RouteNode In DoJazdy(j).Nodes
                                    If Elem.Cell Is DaneDoJazdy_Element Then
                                        If Elem.EnterCorner = DaneDoJazdy_Kierunek Or Elem.LeaveCorner = DaneDoJazdy_Kierunek Then
                                            'Był na wjeździe lub wyjeździe
                                            DaneDoJazdy_jeszczeJazda = False
                                            GoTo NieJadę
                                        End If
                                        For NrWyjazdu As Integer = 0 To UBound(GK)
                                            Dim KieDoZwr As Corners = GK(NrWyjazdu).KierunekDo
                                            If Elem.EnterCorner = KieDoZwr Or Elem.LeaveCorner = KieDoZwr Then
                                                'Był na jakikolwiek wyjeździe
                                                DaneDoJazdy_jeszczeJazda = False
                                                GoTo NieJadę
                                            End If
                                        Next
                                    End If
                                Next
                            Next

                            'Dodanie zwrotek
                            For k As Integer = 1 To UBound(GK)
                                ' Forks here carry their preference as a delay in
                                ' Szukanie_Preferencja rather than adding it to a sum.
                                If GK(k).Preferencja >= 0 AndAlso DaneDoJazdy_Element.Ruch_CzyWolneKonce(DaneDoJazdy_Kierunek, GK(k).KierunekDo) Then
                                    Dim WD As Route = DaneDoJazdy.Clone(True)
                                    WD.Szukanie_Preferencja = GK(k).Preferencja
                                    DoJazdy.Add(WD)
                                    Dim RN As New RouteNode(WD, DaneDoJazdy_Element, DaneDoJazdy_Kierunek, GK(k).KierunekDo)
                                End If
                            Next

                            'Dodanie kolejnego odcinka do aktualnego przebiegu
                            If GK(0).Preferencja < 0 Then
                                'próbujemy wjeżdżać na zablokowaną zwrotnicę
                                DaneDoJazdy_jeszczeJazda = False
                                GoTo NieJadę
                            End If
                            ' The main exit's preference is stored on the searching route (Me),
                            ' not on the candidate, and the pause check below reads it back from
                            ' Me. Above zero, the candidate pauses after this cell. At zero or
                            ' below, it keeps walking.
                            Szukanie_Preferencja = GK(0).Preferencja
                            If Not DaneDoJazdy_Element.Ruch_CzyWolneKonce(DaneDoJazdy_Kierunek, GK(0).KierunekDo) Then
                                'próbujemy wjeżdżać w elemęt gdzie coś stoi
                                DaneDoJazdy_jeszczeJazda = False
                                GoTo NieJadę
                            End If
                            Dim RN2 As New RouteNode(DaneDoJazdy, DaneDoJazdy_Element, DaneDoJazdy_Kierunek, GK(0).KierunekDo)

                            If DaneDoJazdy_WyjechanoZBloku Then
                                'Jestem na wyjściu bloku i chcę wyjechać ze z niego
                                If Not DaneDoJazdy_Element.Block.IsBlockEnd(DaneDoJazdy_Element, DaneDoJazdy_Kierunek, KoniecBloku) Then
                                    Throw New ApplicationException("Internal error: Can't check direction throw block!")
                                End If
                                DaneDoJazdy_Element = DaneDoJazdy_Element.Block.CellEnd(1 - KoniecBloku)
                                Dim RN3 As New RouteNode(DaneDoJazdy, DaneDoJazdy_Element, DaneDoJazdy_Kierunek, GK(0).KierunekDo)
                            End If
                            DaneDoJazdy_WyjechanoZBloku = False

                            'Kontynuacja jazda (lub nie jeśli na zwrotnicę, to staw się pytanie)
                            If Me.Szukanie_Preferencja > 0 Then
                                'Jeżeli już jest zwrotnica - lub coś dalej po drodze rozwidla się - to czekaj na pytanie
                                DaneDoJazdy_jeszczeJazda = True
                                GoTo NieJadę
                            Else
                                'Można jechać dalej
                                DaneDoJazdy_Kierunek = GK(0).KierunekDo
                                GoTo NastępnyZElementu
                            End If
                        Else
                            '--------------------------------------------------------------------------------Nawet nie ma sąsiednego elemęta
                            DaneDoJazdy_jeszczeJazda = False
                        End If
NieJadę:
                        If Not DaneDoJazdy_jeszczeJazda Then
                            DoJazdy.RemoveAt(i)
                        End If
                    End If
                Next
                ' A round always completes before the result is taken, so every candidate reaching
                ' the target in that round competes for the shortest.
                If DocelowiWydłużeni IsNot Nothing Then Exit Do
            Loop
            ' Only the nodes beyond the original ones are copied. Example: if Me holds 4 nodes and
            ' the winning clone has 9, indices 4 to 8 are copied, five nodes in all.
            If DocelowiWydłużeni IsNot Nothing Then
                'Przekopiowanie tego, co trzeba jeszcze przejechać, tam gdzie trzeba
                For j As Integer = Me.Nodes.Count To DocelowiWydłużeni.Nodes.Count - 1
                    Dim WiadomoRouteNodes As RouteNode = DocelowiWydłużeni.Nodes(j)
                    Dim NowyWiadomoRouteNodes As New RouteNode(Me, WiadomoRouteNodes.Cell, WiadomoRouteNodes.EnterCorner, WiadomoRouteNodes.LeaveCorner)
                Next
                Return True
            Else
                'Nie ma żadnej możliwości znalezienia drogi - porzucam temat
                Return False
            End If
        Else
            'Gdy do ostatniego
            'Szukają przejścia od pierwszego elementu a nie jest to żaden element nowy
            Dim SkrótDrugi As New List(Of OneRoute)
            ' Each stored route with a node on the last cell is a starting point, whatever index
            ' that node has. start remembers the index so that only the part after it is copied.
            For Each WiadomoRouteNodes As RouteNode In DirectCast(Nodes(Nodes.Count - 1), RouteNode).Cell.RouteNodes
                Dim WartośćPośrednie As Integer = WiadomoRouteNodes.Route.Nodes.IndexOf(WiadomoRouteNodes)
                If WartośćPośrednie < 0 Then
                    Engine.Log.Send("Route: " & WiadomoRouteNodes.Route.Name & " has invalide list of nodes, recreate it!", CydaRio.ILog.MessageType.Error)
                Else
                    Dim nowy2 As New OneRoute
                    nowy2.i = WartośćPośrednie
                    nowy2.start = WartośćPośrednie
                    nowy2.r = WiadomoRouteNodes.Route
                    nowy2.r.Szukanie_SumaPreferencji = 0

                    SkrótDrugi.Add(nowy2)
                End If
            Next
            Dim IndexMaxFound As OneRoute = Nothing
            Do While SkrótDrugi.Count > 0
                For OO As Integer = SkrótDrugi.Count - 1 To 0 Step -1
                    Dim _Routes As OneRoute = SkrótDrugi(OO)
                    ' Uses the same round delay as the clone search, kept on the stored route's
                    ' own Szukanie_Preferencja.
                    If _Routes.r.Szukanie_Preferencja > 1 Then
                        _Routes.r.Szukanie_Preferencja -= 1
                    Else
                        Dim RN As RouteNode = _Routes.r.Nodes(_Routes.i)
                        Dim Element As CellBase = RN.Cell
                        Dim NowyElement As Boolean = True
                        Dim Kierunek As Corners = RN.LeaveCorner
                        Dim WyjechanoZBloku As Boolean = False
                        ' Walks the stored route step by step, checking that the layout still
                        ' leads to each recorded cell and entry corner. The loop is left only
                        ' through the NieJadę2 label.
                        Do While True
                            If Not CellBase.GetNeighbourCell(Element, Kierunek) Then
                                NowyElement = False
                                GoTo NieJadę2
                            End If
                            _Routes.i += 1
                            If _Routes.i >= _Routes.r.Nodes.Count Then
                                NowyElement = False
                                GoTo NieJadę2
                            End If
                            RN = _Routes.r.Nodes(_Routes.i)
                            If Element IsNot RN.Cell Then
                                NowyElement = False
                                GoTo NieJadę2
                            End If
                            If Kierunek <> RN.EnterCorner Then
                                NowyElement = False
                                GoTo NieJadę2
                            End If
                            ' The target counts only on the stored route's last node, and reaching
                            ' it earlier drops the route. The shortest stored route by total node
                            ' count wins, and a later one wins a tie.
                            If Element Is DocelowyElement AndAlso Kierunek = ZKierunku Then
                                If _Routes.i = _Routes.r.Nodes.Count - 1 Then
                                    If IndexMaxFound IsNot Nothing Then
                                        If IndexMaxFound.r.Nodes.Count >= _Routes.r.Nodes.Count Then IndexMaxFound = _Routes
                                    Else
                                        IndexMaxFound = _Routes
                                    End If
                                    NowyElement = True
                                    GoTo NieJadę2
                                Else
                                    NowyElement = False
                                    GoTo NieJadę2
                                End If
                            End If
                            ' Crossing a block moves to its far end before exits are asked for. A
                            ' cell that is not a block end for this entry throws here instead of
                            ' dropping the route. A far end that does not pass through, or a block
                            ' that is not free, drops the route.
                            If Element.Block IsNot Nothing Then
                                'W bloku?
                                Dim BlEnd As Block.BlockEnds
                                If Not Element.Block.IsBlockEnd(Element, Kierunek, BlEnd) Then
                                    Throw New ApplicationException("Can't find travel direction in block: " & Element.Block.ToString)
                                End If
                                If Not Element.Block.DontStopOnEnd(1 - BlEnd) Then
                                    NowyElement = False
                                    GoTo NieJadę2
                                End If
                                If Not Element.Block.IsFree(True) Then
                                    NowyElement = False
                                    GoTo NieJadę2
                                End If
                                Element = Element.Block.CellEnd(1 - BlEnd)
                                WyjechanoZBloku = True
                            End If

                            If Not Element.Ruch_CzyWolneKonce(Kierunek, Corners.aaNon) Then
                                NowyElement = False
                                GoTo NieJadę2
                            End If
                            Dim GK() As CellBase.Chodzenie_ZWejDoWieluWyjsc_Kierunki = Nothing
                            If Not Element.Chodzenie_ZWejDoWieluWyjsc(Kierunek, Element, GK, True) Then
                                NowyElement = False
                                GoTo NieJadę2
                            End If

                            ' Only the first GK entry whose exit equals the stored LeaveCorner is
                            ' considered. It needs a non-negative preference and a free path.
                            Dim IndexGK As Integer = -1
                            For II As Integer = 0 To GK.GetUpperBound(0)
                                If GK(II).KierunekDo = RN.LeaveCorner Then
                                    If GK(II).Preferencja >= 0 AndAlso Element.Ruch_CzyWolneKonce(Kierunek, GK(II).KierunekDo) Then
                                        IndexGK = II
                                        Exit For
                                    Else
                                        'Próbujemy wjeżdżać w elemęt gdzie coś stoi albo gdzie jest zablokowana zwrotnica
                                    End If
                                    Exit For
                                End If
                            Next

                            If IndexGK < 0 Then
                                'Nie idzie z tymi co chcemy!
                                NowyElement = False
                                GoTo NieJadę2
                            Else
                                _Routes.r.Szukanie_SumaPreferencji += GK(IndexGK).Preferencja

                                ' Skips the stored node for the block's far end.
                                If WyjechanoZBloku Then
                                    'Druga strona bloku zawsze jest bezpośrednia kolejnością w Nodes'ach
                                    _Routes.i += 1
                                    If _Routes.i >= _Routes.r.Nodes.Count Then
                                        NowyElement = False
                                        GoTo NieJadę2
                                    End If
                                End If
                                WyjechanoZBloku = False

                                ' As in the clone search, pausing is decided by Me's
                                ' Szukanie_Preferencja. This branch never assigns it, so it keeps
                                ' whatever value it already had.
                                If Szukanie_Preferencja > 0 Then
                                    NowyElement = True
                                    GoTo NieJadę2
                                Else
                                    Kierunek = GK(IndexGK).KierunekDo
                                End If
                            End If
                        Loop
NieJadę2:
                        If Not NowyElement Then
                            SkrótDrugi.RemoveAt(OO)
                        End If
                    End If
                Next
                If IndexMaxFound IsNot Nothing Then Exit Do
            Loop
            ' Copies the stored route's nodes after start onto Me. Example: a stored route of 10
            ' nodes met at index 3 gives Me six more nodes, from indices 4 to 9.
            If IndexMaxFound IsNot Nothing Then
                'Przekopiowanie tego, co trzeba jeszcze przejechać, tam gdzie trzeba
                For j As Integer = IndexMaxFound.start + 1 To IndexMaxFound.r.Nodes.Count - 1
                    Dim WiadomoRouteNodes As RouteNode = IndexMaxFound.r.Nodes(j)
                    Dim NowyWiadomoRouteNodes As New RouteNode(Me, WiadomoRouteNodes.Cell, WiadomoRouteNodes.EnterCorner, WiadomoRouteNodes.LeaveCorner)
                Next
                Return True
            Else
                'Nie ma żadnej możliwości znalezienia drogi - porzucam temat
                Return False
            End If
        End If
    End Function

#Region "Obsługa"
    ''' <summary>
    ''' Splits the route into temporary sub-routes, cutting between any two consecutive nodes whose
    ''' cells both belong to a block. Each piece is an inclusive-span Clone, and an empty route
    ''' returns Nothing. The first node never starts a cut. Example: with six nodes where only nodes
    ''' 2 and 3 are in blocks, the pieces are nodes 0 to 2 and 3 to 5. A one-node route yields one
    ''' piece holding that node.
    ''' </summary>
    Public Function DzielNaPrzebiegiMiedzyblokowe() As Route()
        If m_Nodes.Count = 0 Then Return Nothing
        Dim Wynik(0) As Route
        Dim WynikIndx As Integer = 0
        Dim m_Przed As RouteNode = m_Nodes(0)
        For i As Integer = 1 To Nodes.Count - 2
            If m_Nodes(i).Cell.Block IsNot Nothing AndAlso m_Nodes(i + 1).Cell.Block IsNot Nothing Then
                'Nowy przebieg z m_Przed do tego
                If WynikIndx > Wynik.GetUpperBound(0) Then
                    ' The array grows by one slot for each piece.
                    ReDim Preserve Wynik(WynikIndx)
                End If
                Wynik(WynikIndx) = Clone(True, m_Przed, m_Nodes(i))
                m_Przed = m_Nodes(i + 1)
                ' Skips the node that starts the next piece, so it cannot immediately end a piece
                ' of its own. The For loop then adds one more.
                i += 1
                WynikIndx += 1
            End If
        Next
        If WynikIndx > Wynik.GetUpperBound(0) Then
            ReDim Preserve Wynik(WynikIndx)
        End If
        Wynik(WynikIndx) = Clone(True, m_Przed, m_Nodes(m_Nodes.Count - 1))
        Return Wynik
    End Function
    ''' <summary>
    ''' Removes the nodes from Elem to the end, or from the node after Elem when RazemZTym is False.
    ''' Elem must belong to this route, or ArgumentException is thrown. El2 is never advanced, so
    ''' the loop depends on clearing a node's Route removing it from m_Nodes and moving the next
    ''' node into place.
    ''' </summary>
    Public Sub DeleteToEnd(ByVal Elem As RouteNode, ByVal RazemZTym As Boolean)
        Dim El2 As Integer = m_Nodes.IndexOf(Elem)
        If El2 < 0 Then Throw New ArgumentException(My.Resources.EnginePassage_RemoveToEnd_WrongItem)
        If Not RazemZTym Then
            El2 += 1
        End If
        Do While El2 <= m_Nodes.Count - 1
            Elem = m_Nodes(El2)
            Elem.Route = Nothing
        Loop
    End Sub
#End Region

    ''' <summary>
    ''' Only non-temporary routes attached to an engine mark it dirty.
    ''' </summary>
    Public Sub SetDirty()
        If m_Engine Is Nothing OrElse IsTemporary Then Exit Sub
        m_Engine.Dirty = True
    End Sub

End Class
