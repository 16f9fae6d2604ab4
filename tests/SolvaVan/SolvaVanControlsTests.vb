Imports System.Windows.Forms
Imports WelraTix
Imports SolvaVan

' SolvaVan's controls over an engine made as Form_Start makes it (New DccEngine + Init): the CV
' trees of Form_EdytorCV / Form_CVSet and the profile charts of the locomotive window.
<TestFixture>
Public Class SolvaVanControlsTests


    Private m_Engine As DccEngine
    Private m_Set As CVSet

    ' A decoder description with one group holding CV 2 "Start voltage" and CV 5 "Top speed",
    ' built as Form_CVSet builds it.
    <SetUp>
    Public Sub SetUp()
        m_Engine = New DccEngine()
        m_Engine.Init(New NoLog, True)
        m_Set = m_Engine.CVSets.AddNew()
        Dim g As CVSetGroup = m_Set.Grupy.AddNew()
        For Each p In {New With {.Nr = 2, .Name = "Start voltage"}, New With {.Nr = 5, .Name = "Top speed"}}
            Dim cv As New CVSetCV
            cv.Numer = p.Nr
            cv.Name = p.Name
            g.CVs.Add(cv)
        Next
    End Sub

    <Test>
    Public Sub CVTree_DodajCV_ShowsLocomotiveValueInItsDescription()
        Dim t As Train = m_Engine.Trains.AddNew()
        t.CVSet = m_Set
        t.CV(2) = 12
        t.CV(99) = 5
        Using tree As New Ctl_CVTree
            tree.myLokomotywa = t
            Dim grupa = CType(tree.Nodes(0), Ctl_CVTree.Element)
            Assert.That(grupa.Nodes(0).Text, [Is].EqualTo("2 -  (12) Start voltage"))
            Assert.That(grupa.Nodes(1).Text, [Is].EqualTo("5 - Top speed"))
            ' CVs the description lacks (99, and the default CVs 3 and 4 of a new engine) go into
            ' the collecting group after the set's groups.
            Dim inne = tree.Nodes(1).Nodes
            Assert.That(inne(inne.Count - 1).Text, [Is].EqualTo("99 -  (5) "))

            Dim el = tree.DodajCV(2, 20)
            Assert.That(el, [Is].SameAs(grupa.Nodes(0)))
            Assert.That(el.Text, [Is].EqualTo("2 -  (20) Start voltage"))
            tree.DodajCV(100, 7)
            Assert.That(tree.Nodes.Count, [Is].EqualTo(2))
            Assert.That(inne(inne.Count - 1).Text, [Is].EqualTo("100 -  (7) "))
        End Using
    End Sub

    <Test>
    Public Sub CVSetTree_UserSelectsCV_RaisesAfterSelectCV()
        Using f As New Form, tree As New Ctl_CVSet_CVTree
            f.Controls.Add(tree)
            f.Show()
            tree.myCVSet = m_Set
            Dim wybrane As CVSetCV = Nothing
            AddHandler tree.AfterSelect_CV, Sub(s, cv) wybrane = cv
            tree.SelectedNode = tree.Nodes(0).Nodes(1)
            Assert.That(wybrane, [Is].SameAs(m_Set.Grupy(0).CVs(1)))
            Assert.That(tree.mySelectedCV, [Is].SameAs(wybrane))
        End Using
    End Sub

    <Test>
    Public Sub ProfilWykresy_ShowsProfileInKmh()
        Dim t As Train = m_Engine.Trains.AddNew()
        t.Profile_Speed(28, False) = 40
        t.Profile_Speed(28, True) = 20
        Using c As New Ctl_ProfilWykresy
            c.myLokomotywa = t
            Dim w0 = CType(c.Controls.Find("Util_WykresCtrl0", True)(0), CydaRioWin.Util_WykresCtrl)
            Dim w1 = CType(c.Controls.Find("Util_WykresCtrl1", True)(0), CydaRioWin.Util_WykresCtrl)
            Assert.That(w0.Wartosci(28), [Is].EqualTo(t.cms2kmh(40.0)))
            Assert.That(w1.Wartosci(28), [Is].EqualTo(t.cms2kmh(20.0)))
            ' Both charts share the larger maximum, so they have one vertical scale.
            Assert.That(w1.WartoscMax, [Is].EqualTo(w0.WartoscMax))
        End Using
    End Sub

End Class
