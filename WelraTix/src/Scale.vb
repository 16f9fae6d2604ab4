' A model-railway scale with a name and a divisor (default 87), registered in an engine's scale
' list through the Engine property. Changing Engine first detaches the scale from the old engine,
' which is refused for that engine's default scale or for any scale a train uses. It then attaches
' the scale to the new engine and gives it a free name if it has none. Name and divisor changes
' mark the attached engine dirty.
Imports System.Runtime.Serialization
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.Security.Permissions
Imports CydaRio.Schematics
Imports System.ComponentModel.Design
''' <summary>
''' Skala modeli kolejowych
''' </summary>
<Serializable()> _
Public Class Scale
    Implements ISerializable


    Private _Nazwa As String
    ''' <summary>
    ''' Nazwa skali
    ''' </summary>
    Public Property Nazwa() As String
        Get
            Return _Nazwa
        End Get
        Set(ByVal value As String)
            If _Nazwa = value Then Exit Property
            _Nazwa = value
            UstawDirty()
        End Set
    End Property

    Private _Dzielnik As Integer = 87
    ''' <summary>
    ''' Dzielnik skali
    ''' </summary>
    Public Property Dzielnik() As Integer
        Get
            Return _Dzielnik
        End Get
        Set(ByVal value As Integer)
            If _Dzielnik = value Then Exit Property
            _Dzielnik = value
            UstawDirty()
        End Set
    End Property

    Private _Engine As DccEngine
    ''' <summary>
    ''' Repozytorium
    ''' </summary>
    Public Property Engine() As DccEngine
        Get
            Return _Engine
        End Get
        Set(ByVal value As DccEngine)
            ' The refusal checks run before anything changes, so a thrown exception leaves the
            ' scale still attached.
            If _Engine IsNot Nothing Then
                If _Engine.DefaultScale Is Me Then Throw New ApplicationException(My.Resources.EngineScale_SetEngine_CantDeleteDefault)
                For Each t As Train In Engine.Trains
                    If t.Scale Is Me Then Throw New ApplicationException(String.Format(My.Resources.EngineScale_SetEngine_CantDeleteUsed, t.ToString))
                Next
                _Engine.mSkale.Remove(Me)
                UstawDirty()
            End If
            ' Assigning Nothing only detaches the scale.
            _Engine = value
            If _Engine IsNot Nothing Then
                ' Picks the first of Skala1, Skala2, and so on that no scale already in the list
                ' uses. With Skala1 and Skala2 taken, the result is Skala3. This scale is not yet
                ' in the list, so it is not compared with itself.
                If _Nazwa Is Nothing Then
                    Dim NrNowa As Integer = 1, NazwaNowa As String
                    Dim OK As Boolean
                    Do
                        NazwaNowa = "Skala" + NrNowa.ToString
                        OK = True
                        For Each Skala As Scale In _Engine.mSkale
                            If NazwaNowa = Skala.Nazwa Then
                                OK = False
                                Exit For
                            End If
                        Next
                        If OK Then _Nazwa = NazwaNowa : Exit Do
                        NrNowa += 1
                    Loop
                End If
                _Engine.mSkale.Add(Me)
                UstawDirty()
            End If
        End Set
    End Property


    ''' <summary>
    ''' Tworzy nowe
    ''' </summary>
    Public Sub New()

    End Sub
    ''' <summary>
    ''' Before an engine is attached, these setters only store the values, because UstawDirty
    ''' returns at once.
    ''' </summary>
    Public Sub New(ByVal Nazwa As String, ByVal Dzielnik As Integer)
        Me.Nazwa = Nazwa
        Me.Dzielnik = Dzielnik
    End Sub

#Region " Load/Save "

    ''' <summary>
    ''' Wczytywanie z formatera 
    ''' </summary>
    Protected Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)

        Dim Wersja As Integer = info.GetInt32("Wersja")

        '?wczytac upione wskazniki
        _Nazwa = info.GetString("Nazwa")
        ' The divisor is read back with GetString and then converted to Integer.
        _Dzielnik = CType(info.GetString("Dzielnik"), Integer)
        _Engine = DirectCast(info.GetValue("Engine", GetType(DccEngine)), DccEngine)


    End Sub

    ''' <summary>
    ''' Zapis do formatter
    ''' </summary>
    <SecurityPermission(SecurityAction.Demand, SerializationFormatter:=True)> _
    Public Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext) Implements ISerializable.GetObjectData

        info.AddValue("Nazwa", _Nazwa)
        info.AddValue("Dzielnik", _Dzielnik)
        info.AddValue("Engine", _Engine)
        info.AddValue("Wersja", 1)

    End Sub

#End Region

    ''' <summary>
    ''' Returns Nothing until a name has been set or generated.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return Nazwa
    End Function

    Sub UstawDirty()
        If _Engine Is Nothing Then Exit Sub
        _Engine.Dirty = True
    End Sub


End Class
