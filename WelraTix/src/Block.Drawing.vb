' Draws one cell of a block on the track sheet, and declares the enums, delegate and small
' parameter classes that Block uses. Rysuj is called with one cell and that cell's interior
' rectangle. It treats the first and last cell of Me.Cells differently from the interior ones, and
' builds every shape from corner points that tor.Rog2Point returns. Interior cells get the
' optional busy frame, the block name and two side strokes. The end cells get sensor posts, which
' are filled when SensorStatus is above zero. The train picture is shifted by the cell's distance
' from the engine-side end, and only cells near that end draw it.
Imports System.Drawing
Imports System.Drawing.Imaging

Partial Public Class Block


#Region "Enums"
  Public Enum BlockEnds
    ''' <summary>
    ''' Unknown is -1, so the two real ends keep the values 0 and 1, and STARTInfo_Direction reuses
    ''' those values.
    ''' </summary>
    Unknown = -1
    RightTopEnd
    LeftBottomEnd
  End Enum

  Public Structure RodzajeDCC_Item
    Public Rodzaj As Block.RodzajeDCC
    Public Nazwa As String
    ''' <summary>
    ''' Returns Nazwa, so any text or list built from ToString shows the name and not the
    ''' structure's type name.
    ''' </summary>
    Public Overrides Function ToString() As String

      Return Nazwa

    End Function

  End Structure

  ''' <summary>
  ''' The values are 0 and 10 and are not consecutive, so code that stores or compares them must use
  ''' these numbers.
  ''' </summary>
  Public Enum RodzajeDCC
    Blok_1czujnik = 0
    Blok_2czujniki = 10
  End Enum

  ''' <summary>
  ''' The values start at 1 and jump to 10 and 11. None is 0, so a default-initialised field of this
  ''' type matches no member.
  ''' </summary>
  Public Enum RodzajeWiezi
    JedenCzujnik = 1
    Czujnik_LewyDolny = 10
    Czujnik_PrawyGorny = 11
  End Enum

  Public Enum STARTInfo_Direction
    RightTopEnd = BlockEnds.RightTopEnd
    LeftBottomEnd = BlockEnds.LeftBottomEnd
    ''' <summary>
    ''' DontChange (100) and ChangeDirection (101) sit well above the BlockEnds values 0 and 1. A
    ''' direction cast from BlockEnds keeps its meaning and cannot collide with these two requests.
    ''' </summary>
    DontChange = 100
    ChangeDirection
  End Enum

  Public Enum STARTInfo_Modes
    StartTrain = 0
    StartTrain_Shunting
    StartTrain_Substitute
    DontStartTrain
  End Enum

  Public Enum SpeedLimitTypes
    ExactlySpeed = 0
    NoMoreThenMax
    NoMoreThenNormal
  End Enum

#End Region


  Public Delegate Sub PrzyjechanoEventHandler(ByVal sender As Object, _
                                              ByVal Przejazdem As Boolean)


  Public Class BlockEnds_ListItem
    Public Property Value As Block.BlockEnds
    Public Property Text As String
  End Class


#Region "Block.STARTInfo"
  Public Class STARTInfo
    Public Direction As STARTInfo_Direction
    Public Mode As STARTInfo_Modes
    Public SourceName As String
    Public ret As Boolean
    Public ServerCtx As IRemoteClient.ServerClientCtx
  End Class
#End Region


  ''' <summary>
  ''' przygotowanie do rysowania
  ''' </summary>
  Public Sub Rysuj(ByVal tor As PlanszaTor,
                   ByVal par As Sheet_DrawParam,
                   ByVal wnetrze As Rectangle)

Czytaj1:

    ' PodJestPociag marks the first cell and PodKoniecPociagu the last. A one-cell block sets
    ' both, and the sensor posts below then leave out their outer points.
    Dim PodJestPociag As Boolean
    Dim PodKoniecPociagu As Boolean
    If tor Is Me.Cells(0) Then
      PodJestPociag = True
    End If
    If tor Is Me.Cells(Me.Cells.Count - 1) Then
      PodKoniecPociagu = True
    End If

    Dim AktIdx As Integer
    Dim AktX As Integer
    Dim AktY As Integer
    ' The normal and selected pens and brushes are created once and disposed only at the end of
    ' the method, so every path, including the jump to Czytaj_Train, must run through to that end.
    Dim pn As New Pen(Me.Engine.Parameters.Blok_Ramka, _
                      par.HalfLineWidth)
    Dim pnZ As New Pen(Me.Engine.Parameters.Blok_Zaznaczony, _
                       par.HalfLineWidth)
    Dim bsh As New SolidBrush(Me.Engine.Parameters.Blok_Ramka)
    Dim bshZ As New SolidBrush(Me.Engine.Parameters.Blok_Zaznaczony)

    ' Srednica is the half line width but never below 2 pixels, so thin lines still give Rog2Point
    ' a visible offset.
    Dim Srednica As Integer = par.HalfLineWidth
    If Srednica < 2 Then Srednica = 2

    ' ramka
    If Not Me.MarkedAsBusyByUser OrElse PodJestPociag OrElse PodKoniecPociagu Then
      ' nie rysuj
    Else
      ' The busy frame is drawn only on interior cells marked busy by the user, as one line
      ' between the corners that follow Corner1a and Corner1b. Adding and then applying Mod 8
      ' wraps the corner number: Corner1a = 7 plus 1 gives 0.
      Dim pts(1) As Point
      AktIdx = 0
      'rogi
      tor.Rog2Point(CType(tor.Corner1a + 1, Corners) Mod 8, wnetrze, AktX, AktY, 0, Srednica, False)
      pts(0).X = AktX
      pts(0).Y = AktY
      tor.Rog2Point(CType(tor.Corner1b + 1, Corners) Mod 8, wnetrze, AktX, AktY, 0, Srednica, False)
      pts(1).X = AktX
      pts(1).Y = AktY
      par.g.DrawLines(pn, pts)

    End If

    ' The train is skipped on the first cell unless DontStopOnEnd(RightTopEnd) holds, and on the
    ' last cell unless DontStopOnEnd(LeftBottomEnd) holds. The empty branches go straight on to
    ' the name.
    If PodJestPociag AndAlso Not Me.DontStopOnEnd(BlockEnds.RightTopEnd) Then
    ElseIf PodKoniecPociagu AndAlso Not Me.DontStopOnEnd(BlockEnds.LeftBottomEnd) Then
    Else


      ' narysuj pociąg s
      Dim TrainToDraw As Train = Nothing
      Dim ia As ImageAttributes = Nothing
      ' A train in this block is drawn normally. Otherwise the PreviousBlock chain is walked back
      ' until a block with a train is found or the chain ends, and that train is drawn through
      ' ImageAttributes with gamma 0.2, so it renders differently from a train that is really
      ' here.
      If Me.CurrentTrain IsNot Nothing Then
        TrainToDraw = Me.CurrentTrain
      ElseIf Me.PreviousBlock IsNot Nothing Then
        Dim b As Block = Me.PreviousBlock
        Do
          ' znajdź blok z którego przyjechałem na podstawie bloku, na który przechodzę
          If b.CurrentTrain IsNot Nothing Then
            TrainToDraw = b.CurrentTrain
            Exit Do
          ElseIf b.PreviousBlock IsNot Nothing Then
            b = b.PreviousBlock
          Else
            Exit Do
          End If
        Loop
        ' ia is created whenever a previous block exists, even if the walk found no train. It is
        ' disposed further down in either case.
        ia = New ImageAttributes
        ia.SetGamma(0.2)
      End If


      If TrainToDraw IsNot Nothing Then


        ' Blocks of two cells or fewer have no room for a train. ia is disposed here because the
        ' jump skips the later Dispose.
        If Me.Cells.Count <= 2 Then
          ' nie rysuj. Pociąg nie mieści się
          If ia IsNot Nothing Then ia.Dispose()
          GoTo Czytaj_Train
        End If

        'rysowanie pociągu
        Dim pts(2) As Point
        Dim rg1, rg2 As Corners
        Dim Przesuniecie As Integer = 0
        Dim Kierunek As Integer = 0
        Dim KierunekJestOdAkt1 As Boolean
        Dim Uwzglednij As Boolean
        'uwzględnij pociąg, jeżeli jest w zasięgu "ix"
        Dim AktSrednica As Integer = Srednica + (par.HalfLineWidth \ 2)
        Uwzglednij = False
        ' The picture starts from the Corner1a side when exactly one of two things is true: the
        ' engine direction is RightTopEnd, or the train has its engine on the end. Otherwise it
        ' starts from Corner1b. Przesuniecie counts cells from that start. With 5 cells and tor at
        ' index 2, it is 1 here (2 with DontStopOnEnd), and in the other branch 2 - (5 - 2) = -1.
        ' Only the ranges 0..2 or -2..0 draw anything.
        If Me.CurrentEngineDirection = Block.BlockEnds.RightTopEnd _
        Xor Me.CurrentTrainHasEngineOnEnd Then
          rg1 = CType(tor.Corner1a + 7, Corners) Mod 8
          rg2 = CType(tor.Corner1a + 1, Corners) Mod 8
          KierunekJestOdAkt1 = True
          Przesuniecie = Me.Cells.IndexOf(tor) - 1
          'sprawdz, czy aktualna plansza zostala dodana bezposrednio do przebiegu
          ' jesli tak, to punkt startu jest 1 plansze dalej
          If Me.DontStopOnEnd(BlockEnds.RightTopEnd) Then _
            Przesuniecie += 1
          ' The magnitude 3 makes the picture three times as long along the track as it is wide
          ' across it; the sign sets which way it extends.
          Kierunek = 3
          If Przesuniecie >= 0 AndAlso Przesuniecie <= 2 Then _
            Uwzglednij = True
        Else
          rg1 = CType(tor.Corner1b + 1, Corners) Mod 8
          rg2 = CType(tor.Corner1b + 7, Corners) Mod 8
          KierunekJestOdAkt1 = False
          Przesuniecie = Me.Cells.IndexOf(tor) - (Me.Cells.Count - 2)
          'sprawdz, czy aktualna plansza zostala dodana bezposrednio do przebiegu
          ' jesli tak, to punkt startu jest 1 plansze wstecz
          If Me.DontStopOnEnd(BlockEnds.LeftBottomEnd) Then _
            Przesuniecie -= 1
          Kierunek = -3
          If Przesuniecie >= -2 AndAlso Przesuniecie <= 0 Then _
            Uwzglednij = True
        End If
        If Uwzglednij Then
          If TrainToDraw.Picture IsNot Nothing Then

            ' DrawImage maps the source rectangle onto three points: upper-left, upper-right and
            ' lower-left. rg1 and rg2 give the two points across the track, and Odl is the
            ' distance between them. Both points are shifted by Przesuniecie whole cells, which
            ' places the picture relative to the start cell rather than to tor.
            tor.Rog2Point(rg1, wnetrze, AktX, AktY, 0, AktSrednica, KierunekJestOdAkt1)
            pts(0).X = AktX
            pts(0).Y = AktY
            tor.Rog2Point(rg2, wnetrze, AktX, AktY, 0, AktSrednica, Not KierunekJestOdAkt1)
            pts(2).X = AktX
            pts(2).Y = AktY
            Dim Odl As Integer
            ' For a vertical track the shift is in Y, and pts(1) lies Kierunek * Odl along Y from
            ' pts(0). The last four lines exchange the two across-track X values so that the
            ' picture's top edge runs along the track.
            If tor.Corner1a = Corners.Corner1_Top Then
              Odl = Math.Abs(pts(0).X - pts(2).X)
              pts(0).X += 1
              pts(0).Y -= tor.Sheet.CellSizeInPixels * Przesuniecie
              pts(2).Y -= tor.Sheet.CellSizeInPixels * Przesuniecie
              pts(1).X = pts(0).X
              pts(1).Y = pts(0).Y + Kierunek * Odl
              ' When the engine is not on the end, the along-track values are exchanged, which
              ' mirrors the picture end to end.
              If Not Me.CurrentTrainHasEngineOnEnd Then
                Dim l As Integer = pts(0).Y
                pts(0).Y = pts(1).Y
                pts(2).Y = pts(1).Y
                pts(1).Y = l
              End If
              Dim itm As Integer = pts(2).X
              pts(2).X = pts(0).X
              pts(1).X = itm
              pts(0).X = itm
            Else
              ' For a horizontal track the shift is in X, and pts(1) lies Kierunek * Odl in X from
              ' pts(0). With Kierunek 3 it is to the left.
              Odl = Math.Abs(pts(0).Y - pts(2).Y)
              pts(0).Y += 1
              pts(0).X += tor.Sheet.CellSizeInPixels * Przesuniecie
              pts(2).X += tor.Sheet.CellSizeInPixels * Przesuniecie
              pts(1).X = pts(0).X - Kierunek * Odl
              pts(1).Y = pts(0).Y
              If Not Me.CurrentTrainHasEngineOnEnd Then
                Dim itm As Integer = pts(0).X
                pts(0).X = pts(1).X
                pts(2).X = pts(1).X
                pts(1).X = itm
              End If
            End If
            par.g.DrawImage(TrainToDraw.Picture, pts, _
                            New Rectangle(0, 0, _
                                          TrainToDraw.Picture.Width, _
                                          TrainToDraw.Picture.Height), _
                            GraphicsUnit.Pixel, _
                            ia)
          Else
            'pociag bez zdjecia
            If Przesuniecie = 0 Then
              Dim ft1 As Font
              Dim FontStyl As FontStyle
              If Not Me.CurrentTrainHasEngineOnEnd Then
                FontStyl = Drawing.FontStyle.Regular
              Else
                FontStyl = Drawing.FontStyle.Underline
              End If
              ft1 = New Font("Arial", _
                             par.FontSize, _
                             FontStyl)
              Dim sf As StringFormat = New StringFormat
              sf.Alignment = StringAlignment.Center
              sf.LineAlignment = StringAlignment.Center
              If tor.Corner1a = Corners.Corner1_Top Then
                sf.FormatFlags = StringFormatFlags.DirectionVertical
              End If
              Dim rf As New RectangleF(wnetrze.X, _
                                       wnetrze.Y, _
                                       wnetrze.Width, _
                                       wnetrze.Height)
              par.g.DrawString(TrainToDraw.Name, _
                               ft1, _
                               Brushes.Black, _
                               rf, _
                               sf)
              ft1.Dispose()
              sf.Dispose()
            End If
          End If
        End If
      End If
      If ia IsNot Nothing Then ia.Dispose()

    End If

' Reached both by normal flow and by the jump for short blocks.
Czytaj_Train:

    'nazwa

    If Not PodJestPociag AndAlso Not PodKoniecPociagu Then
      Dim pts2(1) As Point
      If Me.Name.Length > 0 Then
        If tor.Corner1a <> Corners.Corner1_Top Then
          Dim Przesuniecie, AktY2 As Integer
          Dim ft1 As Font
          Dim bshNazwa As SolidBrush
          ' The name's origin moves left by the cell's distance from index Count - 2. With 6
          ' cells, tor at index 1 and 20-pixel cells, Przesuniecie is 3, so the text starts 60
          ' pixels left of wnetrze.X. The text is drawn twice, first in translucent white (alpha
          ' 153) one pixel down and right, then in translucent black, which gives a light outline.
          Przesuniecie = (Me.Cells.Count - 2) - Me.Cells.IndexOf(tor)
          AktY2 = wnetrze.X - (Przesuniecie * tor.Sheet.CellSizeInPixels)
          ft1 = New Font("Arial", _
                         par.FontSize, _
                         FontStyle.Bold)

          bshNazwa = New SolidBrush(Color.FromArgb(153, 255, 255, 255))
          par.g.DrawString(Me.Name, _
                           ft1, _
                           bshNazwa, _
                           CType(AktY2 + 1, Single), _
                           CType(wnetrze.Y + par.HalfLineWidth + 1, Single))
          bshNazwa.Dispose()

          bshNazwa = New SolidBrush(Color.FromArgb(153, 0, 0, 0))
          par.g.DrawString(Me.Name, _
                           ft1, _
                           bshNazwa, _
                           CType(AktY2, Single), _
                           CType(wnetrze.Y + par.HalfLineWidth, Single))
          bshNazwa.Dispose()
          ft1.Dispose()

        Else
          Dim Przesuniecie, AktY2 As Integer
          Dim ft1 As Font
          Dim bshNazwa As SolidBrush
          ' On a vertical track the origin moves up by the cell's distance from index 1, and the
          ' text runs vertically near the far edge of the cell.
          Przesuniecie = Me.Cells.IndexOf(tor) - 1
          AktY2 = wnetrze.Y - (Przesuniecie * tor.Sheet.CellSizeInPixels)
          Dim sf As New StringFormat
          sf.FormatFlags = StringFormatFlags.DirectionVertical
          ft1 = New Font("Arial", _
                         par.FontSize, _
                         FontStyle.Bold)
          bshNazwa = New SolidBrush(Color.FromArgb(153, 255, 255, 255))
          par.g.DrawString(Me.Name, _
                           ft1, _
                           bshNazwa, _
                           CType(wnetrze.X - par.HalfLineWidth + _
                                 wnetrze.Height - ft1.Height - 1, Single), _
                           CType(AktY2 + 1, Single), _
                           sf)
          bshNazwa.Dispose()
          bshNazwa = New SolidBrush(Color.FromArgb(153, 0, 0, 0))
          par.g.DrawString(Me.Name, _
                           ft1, _
                           bshNazwa, _
                           CType(wnetrze.X - par.HalfLineWidth + _
                                 wnetrze.Height - ft1.Height, Single), _
                           CType(AktY2, Single), _
                           sf)
          bshNazwa.Dispose()
          ft1.Dispose()
          sf.Dispose()
        End If
      End If


      'punkt pomiedzy sensorami
      AktIdx = 0
      'rogi
      tor.Rog2Point(CType(tor.Corner1a + 1, Corners) Mod 8, wnetrze, AktX, AktY, 0, Srednica, False)
      pts2(AktIdx).X = AktX
      pts2(AktIdx).Y = AktY
      AktIdx += 1
      tor.Rog2Point(CType(tor.Corner1a + 3, Corners) Mod 8, wnetrze, AktX, AktY, 0, Srednica, True)
      pts2(AktIdx).X = AktX
      pts2(AktIdx).Y = AktY
      AktIdx += 1

      par.g.DrawLines(pn, pts2)

      AktIdx = 0
      'rogi
      tor.Rog2Point(CType(tor.Corner1b + 1, Corners) Mod 8, wnetrze, AktX, AktY, 0, Srednica, False)
      pts2(AktIdx).X = AktX
      pts2(AktIdx).Y = AktY
      AktIdx += 1
      tor.Rog2Point(CType(tor.Corner1b + 3, Corners) Mod 8, wnetrze, AktX, AktY, 0, Srednica, True)
      pts2(AktIdx).X = AktX
      pts2(AktIdx).Y = AktY
      AktIdx += 1
      par.g.DrawLines(pn, pts2)


    End If




    ' SensorStatus(True) drives the first cell's post and SensorStatus(False) the last cell's. A
    ' value above zero fills the post.
    Dim gnk1 As Integer
    gnk1 = Me.SensorStatus(True)
    If PodJestPociag Then
      Dim pnAkt As Pen
      Dim bshAkt As Brush
      pnAkt = pn
      bshAkt = bsh
      ' A selected end corner switches to the pnZ and bshZ colours.
      If tor.Drawing_IsSelected(tor.Corner1a, Corners.aaNon) Then
        pnAkt = pnZ
        bshAkt = bshZ
      End If

      ' pts1 collects the open outline and pts2 the filled part. Both are sized 11 and cut to the
      ' used count with ReDim Preserve, because DrawLines and FillPolygon use every array element.
      ' The outline runs Corner1a+5, +6, the tip, +2, +3; the outer points +5 and +3 are dropped
      ' when the cell is also the last.
      Dim pts1(10), pts2(10) As Point
      AktIdx = 0
      Dim AktIdx2 As Integer = 0

      If PodKoniecPociagu Then
      Else
        tor.Rog2Point(CType(tor.Corner1a + 5, Corners) Mod 8, wnetrze, AktX, AktY, 0, Srednica, False)
        pts1(AktIdx).X = AktX
        pts1(AktIdx).Y = AktY
        AktIdx += 1
      End If
      tor.Rog2Point(CType(tor.Corner1a + 6, Corners) Mod 8, wnetrze, AktX, AktY, 0, Srednica, False)
      pts1(AktIdx).X = AktX
      pts1(AktIdx).Y = AktY
      pts2(AktIdx2) = pts1(AktIdx)
      AktIdx += 1
      AktIdx2 += 1

      ' At a stopping end the tip is the corner Corner1a itself. With DontStopOnEnd it becomes two
      ' points, at the corners either side, offset by Srednica.
      If Not Me.DontStopOnEnd(BlockEnds.RightTopEnd) Then
        tor.Rog2Point(tor.Corner1a, wnetrze, AktX, AktY, 0, 0, False)
        pts1(AktIdx).X = AktX
        pts1(AktIdx).Y = AktY
        pts2(AktIdx2) = pts1(AktIdx)
        AktIdx += 1
        AktIdx2 += 1
      Else
        tor.Rog2Point(CType(tor.Corner1a - 1, Corners) Mod 8, wnetrze, AktX, AktY, Srednica, Srednica \ 2, False)
        pts1(AktIdx).X = AktX
        pts1(AktIdx).Y = AktY
        pts2(AktIdx2) = pts1(AktIdx)
        AktIdx += 1
        AktIdx2 += 1

        tor.Rog2Point(CType(tor.Corner1a + 1, Corners) Mod 8, wnetrze, AktX, AktY, Srednica, Srednica \ 2, True)
        pts1(AktIdx).X = AktX
        pts1(AktIdx).Y = AktY
        pts2(AktIdx2) = pts1(AktIdx)
        AktIdx += 1
        AktIdx2 += 1
      End If

      tor.Rog2Point(CType(tor.Corner1a + 2, Corners) Mod 8, wnetrze, AktX, AktY, 0, Srednica, False)
      pts1(AktIdx).X = AktX
      pts1(AktIdx).Y = AktY
      pts2(AktIdx2) = pts1(AktIdx)
      AktIdx += 1
      AktIdx2 += 1


      If PodKoniecPociagu Then
      Else
        tor.Rog2Point(CType(tor.Corner1a + 3, Corners) Mod 8, wnetrze, AktX, AktY, 0, Srednica, True)
        pts1(AktIdx).X = AktX
        pts1(AktIdx).Y = AktY
        AktIdx += 1
      End If


      If gnk1 > 0 Then
        ReDim Preserve pts2(AktIdx2 - 1)
        par.g.FillPolygon(bshAkt, pts2)    ' zaznaczony slik
      End If

      ReDim Preserve pts1(AktIdx - 1)
      par.g.DrawLines(pnAkt, pts1)      ' ramka slupka


    End If


    gnk1 = Me.SensorStatus(False)
#Region "EN"
    ' This mirrors the first-cell post, built from Corner1b and LeftBottomEnd, and its outer
    ' points are dropped when the cell is also the first.
    If PodKoniecPociagu Then

      Dim pnAkt As Pen
      Dim bshAkt As Brush

      pnAkt = pn
      bshAkt = bsh
      If tor.Drawing_IsSelected(tor.Corner1b, Corners.aaNon) Then
        pnAkt = pnZ
        bshAkt = bshZ
      End If

      Dim pts1(10), pts2(10) As Point

      AktIdx = 0
      Dim AktIdx2 As Integer = 0

      If PodJestPociag Then
      Else
        tor.Rog2Point(CType(tor.Corner1b + 5, Corners) Mod 8, wnetrze, AktX, AktY, 0, Srednica, False)
        pts1(AktIdx).X = AktX
        pts1(AktIdx).Y = AktY
        AktIdx += 1
      End If
      tor.Rog2Point(CType(tor.Corner1b + 6, Corners) Mod 8, wnetrze, AktX, AktY, 0, Srednica, False)
      pts1(AktIdx).X = AktX
      pts1(AktIdx).Y = AktY
      pts2(AktIdx2) = pts1(AktIdx)
      AktIdx += 1
      AktIdx2 += 1
      If Not Me.DontStopOnEnd(BlockEnds.LeftBottomEnd) Then
        tor.Rog2Point(tor.Corner1b, wnetrze, AktX, AktY, 0, 0, False)
        pts1(AktIdx).X = AktX
        pts1(AktIdx).Y = AktY
        pts2(AktIdx2) = pts1(AktIdx)
        AktIdx += 1
        AktIdx2 += 1
      Else
        tor.Rog2Point(CType(tor.Corner1b - 1, Corners) Mod 8, wnetrze, AktX, AktY, Srednica, Srednica \ 2, False)
        pts1(AktIdx).X = AktX
        pts1(AktIdx).Y = AktY
        pts2(AktIdx2) = pts1(AktIdx)
        AktIdx += 1
        AktIdx2 += 1

        tor.Rog2Point(CType(tor.Corner1b + 1, Corners) Mod 8, wnetrze, AktX, AktY, Srednica, Srednica \ 2, True)
        pts1(AktIdx).X = AktX
        pts1(AktIdx).Y = AktY
        pts2(AktIdx2) = pts1(AktIdx)
        AktIdx += 1
        AktIdx2 += 1
      End If
      tor.Rog2Point(CType(tor.Corner1b + 2, Corners) Mod 8, wnetrze, AktX, AktY, 0, Srednica, False)
      pts1(AktIdx).X = AktX
      pts1(AktIdx).Y = AktY
      pts2(AktIdx2) = pts1(AktIdx)
      AktIdx += 1
      AktIdx2 += 1
      If PodJestPociag Then
      Else
        tor.Rog2Point(CType(tor.Corner1b + 3, Corners) Mod 8, wnetrze, AktX, AktY, 0, Srednica, True)
        pts1(AktIdx).X = AktX
        pts1(AktIdx).Y = AktY
        AktIdx += 1
      End If


      If gnk1 > 0 Then
        ReDim Preserve pts2(AktIdx2 - 1)
        par.g.FillPolygon(bshAkt, pts2)    ' zaznaczony slik
      End If

      ReDim Preserve pts1(AktIdx - 1)
      par.g.DrawLines(pnAkt, pts1)       ' ramka siku

    End If
#End Region

    ' Both the normal flow and the short-block jump arrive here, so the shared pens and brushes
    ' are released once.
    pn.Dispose()
    pnZ.Dispose()
    bsh.Dispose()
    bshZ.Dispose()

    Exit Sub

  End Sub


  ''' <summary>
  ''' wlasnie mam przerysowac sama siebie do RzeczywisteKomorki.BitmapaOrginal
  ''' </summary>
  Public Sub RedrawWholeBlock(ByVal empty As Object)

    ' The argument is ignored, and each cell in m_Cells is redrawn with Nothing.
    For Each tor As CellBase In m_Cells

      tor.Redraw(Nothing)

    Next

  End Sub


  Private Class Urzadzenia_Arg

    Public przebieg As Route
    Public Akt As RouteNode
    Public Wlacz As Boolean

  End Class


  ''' <summary>
  ''' jest to kontekst funkcji AfterSetupRoute, która dziedziczy 
  ''' z wywoływacza dane o przebiegu oraz kierunku
  ''' </summary>
  Public Class AfterSetupRoute_Params
    Public Przebieg As Route
    Public Kierunek As Block.BlockEnds

    ''' <summary>
    ''' Stores the given route reference and direction as they are.
    ''' </summary>
    Public Sub New(ByVal _Przebieg As Route, _
                   ByVal _Kierunek As Block.BlockEnds)

      Przebieg = _Przebieg
      Kierunek = _Kierunek

    End Sub

  End Class

  Private Class SetPassageToBlock_Info
    Public StartBlockEnd As BlockEnds
    Public DestBlock As Block
    Public DestBlockEnd As BlockEnds
    Public callback As EndOfJobCallback
  End Class

  ''' <summary>
  ''' IsError is fixed at 99, apart from the consecutive values 0 to 4 of the other statuses.
  ''' </summary>
  Public Enum TrainStatuses
    StopOrMissing
    Running
    BeforeSlowDown
    Breaking
    Shunting
    IsError = 99
  End Enum

End Class
