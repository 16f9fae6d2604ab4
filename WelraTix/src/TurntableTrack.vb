' Describes one track of a turntable or transfer table. Its settings are whether the track is
' present, which border side and number it exits by, its exit mode, and an optional stop-distance
' correction. Each setter marks the owning turntable dirty only when the value actually changes.
' The track number is not stored; it comes from the track's position in its turntable. For
' transfer tables, the exit side is computed from that number instead of being stored. Binary
' serialization is versioned, while SaveToXML writes only attributes that differ from their
' defaults.
Imports System.Runtime.Serialization
Imports System.Xml


<System.Serializable()> _
Public Class TurntableTrack
    Implements ISerializable

    Private ReadOnly m_Turntable As Turntable
    ''' <summary>
    ''' When this is False, BorderExitSite reads as aaNon and BorderExitNumber reads as 0 for a
    ''' turntable that is not a transfer table. The stored values are kept.
    ''' </summary>
    Private m_IsPresent As Boolean = True ' Czy jest torem produkcyjnym 

    Private m_BorderExitSite As Corners = Corners.aaNon ' Gdzie to jest wyjscie
    Private m_BorderExitNumber As Int32 = 0 ' I Ktory to jest zwrot (dana istotna tylko dla Non-Transfer-Table

    Private m_ExitMode As ExitModes = ExitModes.Normal


    ''' <summary>
    ''' Nothing means no correction. Binary storage pairs the value with an "_Exists" flag so that
    ''' Nothing can round-trip.
    ''' </summary>
    Private m_StopDistanceCorrection As Nullable(Of Double) = Nothing 'Brzeg klocka do brzegu klocka na drugim przodzie w tym kierunku. Czyli zwykle 13 lub 15

    Private Const VERSION As Int32 = 3

    ''' <summary>
    ''' These values are stored as integers in both the binary and XML formats, so existing numbers
    ''' must not change.
    ''' </summary>
    Public Enum ExitModes As Int32
        Normal = 0  ' Wyjezdza w kierunku w ktorym strzalka wskazuje (czyli podwaja to jeden z ExitSites jesli to TansferTable
        Forwards = 1
        Backwards = 2
        [Shortest] = 10  '=Forwards or Backward. Choose one that is less then 1/2

    End Enum
    Public Class ExitMode_NumberAndName
        Public Overrides Function ToString() As String
            Return Name
        End Function
        Public Sub New(ByVal Number As ExitModes, ByVal Name As String)
            Me.m_Name = Name
            Me.m_Number = Number
        End Sub
        Private m_Name As String
        Private m_Number As ExitModes
        Public Property Name() As String
            Get
                Return Me.m_Name
            End Get
            Set(ByVal value As String)
                Me.m_Name = value
            End Set
        End Property
        Public Property Number() As ExitModes
            Get
                Return Me.m_Number
            End Get
            Set(ByVal value As ExitModes)
                Me.m_Number = value
            End Set
        End Property
    End Class
    ''' <summary>
    ''' Pairs each mode with its localized resource text. ToString returns that text, so a list
    ''' bound to these objects displays the names.
    ''' </summary>
    Public Shared Function ExitMode_GetName() As List(Of ExitMode_NumberAndName)
        Return New List(Of ExitMode_NumberAndName) From { _
            New ExitMode_NumberAndName(ExitModes.Normal, My.Resources.TurnTable_ExitModes_Default), _
            New ExitMode_NumberAndName(ExitModes.Forwards, My.Resources.TurnTable_ExitModes_Forwards), _
            New ExitMode_NumberAndName(ExitModes.Backwards, My.Resources.TurnTable_ExitModes_Backwards), _
            New ExitMode_NumberAndName(ExitModes.Shortest, My.Resources.TurnTable_ExitModes_Shortest)}
    End Function

    ''' <summary>
    ''' Gives a 1-based number: the track at index 0 in its turntable is number 1. It changes
    ''' whenever the track's position in the turntable changes.
    ''' </summary>
    Public ReadOnly Property Number() As Int32
        Get
            Return m_Turntable.Tracks_GetTrackNo(Me) + 1
        End Get
    End Property
    Public ReadOnly Property Turntable() As Turntable
        Get
            Return Me.m_Turntable
        End Get
    End Property
    Public Property IsPresent() As Boolean
        Get
            Return Me.m_IsPresent
        End Get
        Set(ByVal value As Boolean)
            If Me.m_IsPresent = value Then
                Exit Property
            Else
                Me.m_IsPresent = value
                SetDirty()
            End If
        End Set
    End Property
    ''' <summary>
    ''' On a transfer table the stored site is ignored and the side alternates with the track
    ''' number. A vertical table puts odd numbers on the left and even numbers on the right, so
    ''' track 3 exits left. A horizontal table puts odd numbers at the bottom and even numbers at
    ''' the top.
    ''' </summary>
    Public Property BorderExitSite() As Corners
        Get
            If Me.Turntable.IsTransferTable Then
                If Me.Turntable.IsVerticalTransfertable Then
                    If Me.Number Mod 2 <> 0 Then
                        Return Corners.Corner7_Left
                    Else
                        Return Corners.Corner3_Right
                    End If
                Else
                    If Me.Number Mod 2 <> 0 Then
                        Return Corners.Corner5_Bottom
                    Else
                        Return Corners.Corner1_Top
                    End If
                End If
            End If
            If Me.IsPresent = False Then Return Corners.aaNon
            Return Me.m_BorderExitSite
        End Get
        Set(ByVal value As Corners)
            ' Transfer-table sides are computed, so setting one is refused. Otherwise only the
            ' four straight sides or aaNon are allowed.
            If Me.Turntable IsNot Nothing AndAlso Me.Turntable.IsTransferTable Then
                Throw New ApplicationException(My.Resources.TracktableTrack_CantChangeExitSite)
            End If
            Select Case value
                Case Corners.Corner1_Top, Corners.Corner3_Right, Corners.Corner5_Bottom, Corners.Corner7_Left
                Case Corners.aaNon

                Case Else
                    Throw New ApplicationException("ExitSite can be set only to one of following: Top, Bottom, Left, Right and Non!")
            End Select

            If Me.m_BorderExitSite <> value Then
                Me.m_BorderExitSite = value
                SetDirty()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Reads 0 when the track is not present or has no exit side, so callers need no separate
    ''' check.
    ''' </summary>
    Public Property BorderExitNumber() As Int32
        Get
            If Me.IsPresent = False OrElse Me.BorderExitSite = Corners.aaNon Then
                Return 0
            End If
            Return Me.m_BorderExitNumber
        End Get
        Set(ByVal value As Int32)
            If value < 0 Then
                Throw New ArgumentOutOfRangeException("ExitNumber can't be less then 0!")
            End If

            If value <> Me.m_BorderExitNumber Then
                Me.m_BorderExitNumber = value
                SetDirty()
            End If
        End Set
    End Property

    Public Property ExitMode() As ExitModes
        Get
            Return Me.m_ExitMode
        End Get
        Set(ByVal value As ExitModes)
            If Me.m_ExitMode <> value Then
                Me.m_ExitMode = value
                SetDirty()
            End If
        End Set
    End Property
    Public Property StopDistanceCorrection() As Nullable(Of Double)
        Get
            Return Me.m_StopDistanceCorrection
        End Get
        Set(ByVal value As Nullable(Of Double))
            ' The HasValue test catches a change between Nothing and a value. A lifted <> with a
            ' Nothing operand yields Nothing, which If treats as not true, so two Nothings do not
            ' mark the turntable dirty.
            If value.HasValue <> Me.m_StopDistanceCorrection.HasValue OrElse value <> Me.m_StopDistanceCorrection Then
                Me.m_StopDistanceCorrection = value
                SetDirty()
            End If
        End Set
    End Property




    ''' <summary>
    ''' Only the owner is set. The new track is present, has no exit side, exit number 0, Normal
    ''' mode and no correction.
    ''' </summary>
    Friend Sub New(ByVal t As Turntable)

        Me.m_Turntable = t
    End Sub

    ''' <summary>
    ''' The Wersja value controls which keys are read. Version 1 data leaves ExitMode as Normal, and
    ''' data before version 3 leaves the correction as Nothing.
    ''' </summary>
    Protected Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
        Dim Wersja As Int32 = info.GetInt32("Wersja")

        Me.m_Turntable = DirectCast(info.GetValue("Turntable", GetType(Turntable)), Turntable)

        Me.m_BorderExitNumber = info.GetInt32("ExitNumber")
        Me.m_BorderExitSite = DirectCast(info.GetInt32("ExitSite"), Corners)
        Me.m_IsPresent = info.GetBoolean("IsPresent")
        If Wersja >= 2 Then
            Me.m_ExitMode = DirectCast(info.GetInt32("ExitMode"), ExitModes)
        End If
        If Wersja >= 3 Then
            If info.GetBoolean("StopDistanceCorrection_Exists") Then
                Me.m_StopDistanceCorrection = info.GetDouble("StopDistanceCorrection")
            Else
                Me.m_StopDistanceCorrection = Nothing
            End If
        End If
    End Sub

    ''' <summary>
    ''' Every key is always written. The correction value itself is written only when it exists, so
    ''' readers must check StopDistanceCorrection_Exists before reading it.
    ''' </summary>
    Public Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext) Implements ISerializable.GetObjectData

        info.AddValue("Turntable", Me.m_Turntable, GetType(Turntable)) ' Tylko po to, zeby dostac z powrotem w razie odtwarzania

        info.AddValue("ExitNumber", Me.m_BorderExitNumber)
        info.AddValue("ExitSite", CType(Me.m_BorderExitSite, Int32))
        info.AddValue("IsPresent", Me.m_IsPresent)
        info.AddValue("ExitMode", CType(Me.m_ExitMode, Int32))

        ' tylko po to, aby dodawanie nowego pola nie znieslo komp. wstecz.
        info.AddValue("StopDistanceCorrection_Exists", Me.m_StopDistanceCorrection.HasValue)
        If Me.m_StopDistanceCorrection.HasValue Then
            info.AddValue("StopDistanceCorrection", Me.m_StopDistanceCorrection.Value)
        End If

        info.AddValue("Wersja", VERSION)
    End Sub

    ''' <summary>
    ''' Index is the 1-based Number. BorderExitSite is written only for present tracks that have a
    ''' side, which for transfer tables is the computed side. BorderExitNumber is written only for
    ''' turntables that are not transfer tables. IsPresent is written only when it is False, and
    ''' ExitMode is written as an integer only when it is not Normal.
    ''' </summary>
    Public Sub SaveToXML(ByVal x As XmlWriter)

        x.WriteStartElement("Track")
        x.WriteAttributeString("Version3", XmlConvert.ToString(VERSION))
        x.WriteAttributeString("Index", XmlConvert.ToString(Me.Number))
        If Not Me.Turntable.IsTransferTable AndAlso Me.BorderExitSite <> Corners.aaNon Then
            x.WriteAttributeString("BorderExitNumber", XmlConvert.ToString(Me.BorderExitNumber))
        End If
        If IsPresent AndAlso Me.BorderExitSite <> Corners.aaNon Then
            x.WriteAttributeString("BorderExitSite", XmlConvert.ToString(CType(Me.BorderExitSite, Int32)))
        End If
        If Me.IsPresent = False Then
            x.WriteAttributeString("IsPresent", XmlConvert.ToString(Me.IsPresent))
        End If
        If Me.ExitMode <> ExitModes.Normal Then
            x.WriteAttributeString("ExitMode", CStr(CInt(Me.ExitMode)))
        End If
        If Me.StopDistanceCorrection.HasValue Then
            x.WriteAttributeString("StopDistanceCorrection", XmlConvert.ToString(Me.StopDistanceCorrection.Value))
        End If
        x.WriteEndElement()
    End Sub

    ''' <summary>
    ''' Copies the raw fields directly, bypassing the setters. As a result nothing is validated, no
    ''' dirty flag is set, and the target keeps its own turntable.
    ''' </summary>
    Public Sub CopyTo(ByVal itm As TurntableTrack)
        itm.m_BorderExitNumber = Me.m_BorderExitNumber
        itm.m_BorderExitSite = Me.m_BorderExitSite
        itm.m_IsPresent = Me.m_IsPresent
        itm.m_ExitMode = Me.m_ExitMode
        itm.m_StopDistanceCorrection = m_StopDistanceCorrection
    End Sub

    Friend Sub BeforeDelete()


    End Sub
    ''' <summary>
    ''' Forwards the change to the owning turntable, which holds the dirty state.
    ''' </summary>
    Public Sub SetDirty()
        If Me.Turntable IsNot Nothing Then
            Me.Turntable.SetDirty()
        End If
    End Sub

End Class
