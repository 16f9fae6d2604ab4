''' <summary>
''' Numbers eight positions clockwise from left-top (0) to left (7); -1 means none.
''' </summary>
Public Enum Corners As Integer
  aaNon = -1
  Corner0_LeftTop = 0
  Corner1_Top = 1
  Corner2_RightTop = 2
  Corner3_Right = 3
  Corner4_RightBottom = 4
  Corner5_Bottom = 5
  Corner6_LeftBottom = 6
  Corner7_Left = 7
  Turntable_TrackNo = 101
End Enum
