' Fills a tree with the groups and CVs of a CVSet and overlays CV values taken from a Train's
' CVLista. Setting myLokomotywa passes the train's CVSet, or Nothing, to myCVSet. myCVSet falls
' back to a standard set read once from CVList.xml beside the executable, and rebuilds the tree
' only when the resulting set instance changes. Both setters then run TreeView_Wczytaj_Wartosci,
' which clears shown values, copies matching values from the train and passes any train CV not
' found in the tree to DodajCV. Every node is an Element whose myLiczText builds its text from
' number, value and name.
Imports WelraTix
''' <summary>
''' kontrolka do obsługi CVSetu regulatora
''' </summary>
Partial Public Class Ctl_CVTree
    Inherits System.Windows.Forms.TreeView

#Region "Właściwości"

    ''' <summary>
    ''' It is appended directly to Application.StartupPath, so it carries its own leading separator.
    ''' </summary>
    Private Const PLIK_XML As String = "\CVList.xml"


    ''' <summary>
    ''' Loaded lazily and cached; if loading fails it stays Nothing, and the load is tried again on
    ''' the next myCVSet assignment.
    ''' </summary>
    Private m_CVSet_Standard As CVSet
    
    Private m_Loc As Train
    ''' <summary>
    ''' wskaźnik do lokomotywy dla której załadować CVSet
    ''' </summary>
    <System.ComponentModel.ReadOnlyAttribute(True)> _
    Public Property myLokomotywa() As Train
        Get
            Return m_Loc
        End Get
        Set(ByVal value As Train)
            ' Set first because TreeView_Wczytaj_Wartosci, called from the myCVSet setter, reads
            ' myLokomotywa.
            m_Loc = value
            If m_Loc Is Nothing Then
                myCVSet = Nothing
            Else
                myCVSet = m_Loc.CVSet
            End If

            TreeView_Wczytaj_Wartosci()
            OnAfterSelect(New TreeViewEventArgs(Me.SelectedNode, TreeViewAction.Unknown))
        End Set
    End Property


    Private m_CVSet As CVSet
    ''' <summary>
    ''' CVSet do załadowania do drzewa. jeżeli nie jest przekazane żadne CVSet to ładuje się plik .\CVList.xml
    ''' żeby wymusić ponowne załadowanie należy zrobić tak: aContola.myCVSet=Nothing:aContola.myCVSet=aZew.
    ''' </summary>
    Public Property myCVSet() As CVSet
        Get
            Return m_CVSet
        End Get
        Set(ByVal value As CVSet)
            Dim cvs As CVSet

            If m_CVSet_Standard Is Nothing Then
                Dim xFile As String = Application.StartupPath + PLIK_XML
                ' Any load error is swallowed and the fallback stays Nothing, so the tree can end
                ' up empty.
                Try
                    m_CVSet_Standard = CVSet.XMLLoad(xFile)
                Catch ex As Exception
                End Try
            End If

            ' A Nothing value means "use the standard set", so assigning Nothing empties the tree
            ' only when the standard file failed to load.
            cvs = m_CVSet_Standard
            'jeżeli jakiś cvset został przekazany, a więc nie jest nullem to przepisujemy go do zmiennej "lokalnej"
            If Not value Is Nothing Then
                cvs = value
            End If
            '"lokalna" zmienna ma instancję w której myCVSet jest różny od aktualnego myCVSet, więc załadowujemy sobie drzewo
            If Not Object.ReferenceEquals(m_CVSet, cvs) OrElse (m_CVSet Is Nothing) <> (cvs Is Nothing) Then
                m_CVSet = cvs
                Me.TreeView_Wczytaj()
            End If

            TreeView_Wczytaj_Wartosci()
            ' AfterSelect is raised again with the current node, so listeners see refreshed values
            ' even when the selection did not change.
            OnAfterSelect(New TreeViewEventArgs(Me.SelectedNode, TreeViewAction.Unknown))
        End Set
    End Property
#End Region



#Region "Funkcje tree widoku"
    Private Sub TreeView_Wczytaj()
        ' Set once any group has been added, so the first node is selected only when one exists.
        Dim zniknal As Boolean = False

        Try
            Me.BeginUpdate()
            Nodes.Clear()
            If Not m_CVSet Is Nothing Then
                For Each g As CVSetGroup In m_CVSet.Grupy
                    Dim grupaElement As New Element(g)
                    Nodes.Add(grupaElement)
                    zniknal = True
                    For Each cv As CVSetCV In g.CVs
                        grupaElement.Nodes.Add(New Element(cv))
                    Next
                    ' Expansion is applied after the children are added, following the group's
                    ' Rozwin flag.
                    grupaElement.myExpandGroup()
                Next
            End If

            If zniknal Then
                Me.SelectedNode = Me.Nodes.Item(0)
            End If
        Finally
            Me.EndUpdate()
        End Try
    End Sub

    ''' <summary>
    ''' Values are cleared first and then overlaid; for example, if the train lists CV 29 and CV 300
    ''' and only 29 is in the tree, node 29 shows its value and CV 300 goes to DodajCV.
    ''' </summary>
    Private Sub TreeView_Wczytaj_Wartosci()
        Try
            Me.BeginUpdate()

            For Each e As Element In Me.Nodes
                e.myJestWartosc = False
                e.myLiczText()
                For Each c As Element In e.Nodes
                    c.myJestWartosc = False
                    c.myLiczText()
                Next
                If e.myGrupa Is Nothing Then
                    Me.Nodes.Remove(e)
                End If
            Next
            If Not myLokomotywa Is Nothing Then
                Dim l As System.Collections.ArrayList = myLokomotywa.CVLista
                For Each x As Train.CVItem In l
                    ' OK flags are reset so that the last loop sees only items left unmatched in
                    ' this pass.
                    x.OK = False
                Next
                For Each er As Element In Me.Nodes
                    For Each e As Element In er.Nodes
                        Dim bylo As Boolean = False
                        For Each x As Train.CVItem In l
                            ' Every child with a matching number gets the value; if the train
                            ' lists a number twice, the later entry wins.
                            If x.Numer = e.myCV.Numer Then
                                e.myWartosc = x.Wartosc
                                e.myLiczText()
                                x.OK = True
                                bylo = True
                            End If
                        Next
                        If Not bylo AndAlso e.myCV Is Nothing Then
                            er.Nodes.Remove(e)
                        End If
                    Next
                Next
                ' Unmatched train CVs are added through DodajCV, which reuses or creates the
                ' trailing resource-named group.
                For Each i As Train.CVItem In l
                    If Not i.OK Then
                        Me.DodajCV(i.Numer, i.Wartosc)
                    End If
                Next
            End If
        Finally
            Me.EndUpdate()
        End Try
    End Sub

    ''' <summary>
    ''' klasa służąca do przechowywania CV jak i ich grup
    ''' </summary>
    Public Class Element
        Inherits TreeNode
        Public ReadOnly myGrupa As CVSetGroup
        Public ReadOnly myCV As CVSetCV
        ''' <summary>
        ''' Chooses the text format in myLiczText and whether myExpandGroup does anything.
        ''' </summary>
        Public myToGrupa As Boolean
        ''' <summary>
        ''' ReadOnly - numer dziesiętny komórki pamięci
        ''' </summary>
        Public myNumer As String
        ''' <summary>
        ''' ReadOnly - nazwa CV lub jego przeznaczenie
        ''' </summary>
        Public myNazwa As String
        ''' <summary>
        ''' Cleared by TreeView_Wczytaj_Wartosci and set by the myWartosc setter; while False, no
        ''' value appears in the node text.
        ''' </summary>
        Public myJestWartosc As Boolean
        Private m_Wartosc As String
        Public myPorownanie_JestWartosc As Boolean
        Public myPorownanie_Wartosc As String
        ''' <summary>
        ''' Wartość pamięci. Jeżeli do zmiennej zostanie przypisana wartość, to zostanie
        ''' uruchomiona myJestWartosc:=true.
        ''' Jeżeli wartość nie jest ustawiona to znaczy że w CV jest nieznana wartość i nie należy
        ''' wysyłać jej na modelu.
        ''' </summary>
        Public Property myWartosc As String
            Get
                Return m_Wartosc
            End Get
            Set(ByVal value As String)
                ' Any assignment, Nothing included, marks the value as present.
                m_Wartosc = value
                myJestWartosc = True
            End Set
        End Property

        Public Sub New(ByVal Grupa As CVSetGroup)
            Me.myToGrupa = True
            Me.myGrupa = Grupa
            ' The name comes from Grupa.ToString, so this constructor needs a non-null group.
            Me.myNazwa = Grupa.ToString()
            Me.BackColor = Drawing.Color.DarkGray

            If (Not Grupa Is Nothing) AndAlso Grupa.Rozwin Then
                Expand()
            End If

            myLiczText()

        End Sub

        ''' <summary>
        ''' Group node with no CVSetGroup, used by DodajCV; myGrupa stays Nothing, so myExpandGroup
        ''' always expands it.
        ''' </summary>
        Public Sub New(ByVal s As String)
            Me.myToGrupa = True
            BackColor = Drawing.Color.DarkGray
            Me.myNazwa = s
            Expand()
            myLiczText()
        End Sub

        Public Sub New(ByVal cv As CVSetCV)
            Me.myToGrupa = False
            Me.myCV = cv
            Me.myNumer = cv.Numer
            Me.myNazwa = cv.Name
            myLiczText()
        End Sub
        ''' <summary>
        '''	tworze zwykły cv
        ''' </summary>
        ''' <param name="Numer">numer dziesiętny komórki CV</param>
        Public Sub New(ByVal Numer As Integer)
            Me.myToGrupa = False
            Me.myNumer = Numer
            myLiczText()
        End Sub

        ''' <summary>
        ''' Example: number "29", value "6", name "Config" gives "29 -  (6) Config"; with no value
        ''' it gives "29 - Config".
        ''' </summary>
        Public Sub myLiczText()
            Dim s As String = ""
            If Me.myToGrupa Then
                s = Me.myNazwa
            Else
                s = Me.myNumer & " - "
                If Me.myJestWartosc Then s = s & " (" & Me.myWartosc & ") "
                s = s & Me.myNazwa
            End If
            Me.Text = s
        End Sub

        ''' <summary>
        ''' CV nodes are left alone; a group without a CVSetGroup always expands, otherwise Rozwin
        ''' decides.
        ''' </summary>
        Public Sub myExpandGroup()
            If Me.myToGrupa Then
                If Me.myGrupa Is Nothing Then
                    Me.Expand()
                Else
                    If Me.myGrupa.Rozwin Then Me.Expand()
                End If
            End If
        End Sub

    End Class


   
#End Region

    ''' <summary>
    ''' funkcja sluzaca do dodawania CV do treeview
    ''' </summary>
    ''' <param name="Numer">numer CV do dodania</param>
    ''' <param name="Wartosc">Wartosc jaka ma przyjac dodawane CV</param>
    Public Function DodajCV(ByVal Numer As Integer, ByVal Wartosc As Byte) As Element
        ' This resource string is both the display name and the key that finds the group again on
        ' later calls.
        Dim NUG As String = My.Resources.Ctl_CVTree_Group
        Dim CVelement As Element = Nothing
        Dim nieDodawac As Boolean = False
        Dim ostatniElement As Element
        ' The search covers every group; every child with that number is updated, and the last
        ' match is returned.
        For Each ostatniElement In Me.Nodes
            For Each istniejacy As Element In ostatniElement.Nodes
                ' The String myNumer is compared with the Integer through VB's implicit
                ' conversion.
                If (istniejacy.myNumer = Numer) Then
                    istniejacy.myJestWartosc = True
                    istniejacy.myWartosc = Wartosc
                    istniejacy.myLiczText()
                    CVelement = istniejacy
                    nieDodawac = True
                End If
            Next istniejacy
        Next ostatniElement

        If Not nieDodawac Then
            Dim UWAGA As Boolean = False
            Dim CVgrupa As Element = Nothing
            ' Only the last top-level node is reused, and only if it is a group with that name;
            ' otherwise a new group is appended at the end.
            If GetNodeCount(False) > 0 Then
                CVgrupa = Me.Nodes.Item(GetNodeCount(False) - 1)
                If Not CVgrupa.myToGrupa Then
                    CVgrupa = Nothing
                Else
                    If CVgrupa.myNazwa <> NUG Then CVgrupa = Nothing
                End If
            End If
            If CVgrupa Is Nothing Then
                CVgrupa = New Element(NUG)
                Me.Nodes.Add(CVgrupa)
                UWAGA = True
            End If
            CVelement = New Element(Numer)
            CVelement.myWartosc = Wartosc
            CVelement.myLiczText()
            CVgrupa.Nodes.Add(CVelement)
            ' Only a newly created group is expanded, and since it has no CVSetGroup it always
            ' opens.
            If UWAGA Then CVgrupa.myExpandGroup()
        End If
        Return CVelement
    End Function

End Class
