''' <summary>
''' Builds ready-made lists of CornerName entries, each pairing a Corners value with its text from
''' the application resources. GetNameList_All gives corners 0 to 7, and GetNameList_OnlySides gives
''' only the odd numbers 1, 3, 5 and 7. Both begin with a -1 entry that has empty text, and each
''' call returns a new list.
''' </summary>
Public Class CornerNameList
  Inherits System.Collections.Generic.List(Of CornerName)

  Public Shared Function GetNameList_All() As CornerNameList

    Dim ret As New CornerNameList

    ret.AddRange({ _
                 New CornerName(-1, ""), _
                 New CornerName(0, My.Resources.Corner0_LeftTop), _
                 New CornerName(1, My.Resources.Corner1_Top), _
                 New CornerName(2, My.Resources.Corner2_RightTop), _
                 New CornerName(3, My.Resources.Corner3_Right), _
                 New CornerName(4, My.Resources.Corner4_RightBottom), _
                 New CornerName(5, My.Resources.Corner5_Bottom), _
                 New CornerName(6, My.Resources.Corner6_LeftBottom), _
                 New CornerName(7, My.Resources.Corner7_Left)})

    Return ret

  End Function

  Public Shared Function GetNameList_OnlySides() As CornerNameList

    Dim ret As New CornerNameList

    ret.AddRange({ _
                 New CornerName(-1, ""), _
                 New CornerName(1, My.Resources.Corner1_Top), _
                 New CornerName(3, My.Resources.Corner3_Right), _
                 New CornerName(5, My.Resources.Corner5_Bottom), _
                 New CornerName(7, My.Resources.Corner7_Left)})

    Return ret

  End Function


End Class

Public Class CornerName

  Private m_Name As String
  Private m_Number As Corners

  Public Property Name As String
    Get
      Return m_Name
    End Get
    Set(value As String)
      m_Name = value
    End Set
  End Property


  Public Property Number As Corners
    Get
      Return m_Number
    End Get
    Set(value As Corners)
      m_Number = value
    End Set
  End Property


  ''' <summary>
  ''' Returns Name, so lists built from ToString show the resource text.
  ''' </summary>
  Public Overrides Function ToString() As String

    Return Name

  End Function

  ''' <summary>
  ''' Number is cast to Corners without a range check, so the -1 entry is stored as it is.
  ''' </summary>
  Public Sub New(ByVal Number As Integer,
                 ByVal Name As String)
    m_Name = Name
    m_Number = CType(Number, Corners)

  End Sub

End Class
