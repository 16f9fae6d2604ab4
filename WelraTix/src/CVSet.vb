' Holds one named set of decoder CV descriptions, organised into groups of CVs, and moves it in
' and out of several forms: binary serialization, a detached copy, its own XML layout,
' decoder-config XML files and the sectioned text format read by ImportFromProlok. The XML and
' Prolok loaders each build a fresh, detached CVSet and fill it through the public properties, so
' the set's own setters mark nothing dirty while loading. The download helpers fetch a file list
' or a single file into a fixed path in the temp directory and then hand that file to the matching
' loader. Once the set is attached to a CVSet_List, changes to its text and version properties are
' reported to that list through UstawDirty.
Imports System.Xml, CommBase

<Serializable()> Public Class CVSet
	Implements System.Runtime.Serialization.ISerializable
	Implements System.ICloneable

	''' <summary>
	''' Back-reference to the owning list. While it is Nothing the set is detached, and UstawDirty
	''' and InformujOZmianiach do nothing.
	''' </summary>
	Friend m_Lista As CVSet_List
	Public Property Lista() As CVSet_List
		Get
			Return Me.m_Lista
		End Get
		Set(ByVal value As CVSet_List)
			' Reassigning the current list would otherwise remove the set and add it again. The
			' setter never writes m_Lista itself; the field is Friend, so keeping it in step is
			' left to CVSet_List's Remove and Add.
			If value Is Me.m_Lista Then Exit Property
			If Not Me.m_Lista Is Nothing Then Me.m_Lista.Remove(Me)
			If Not value Is Nothing Then value.Add(Me)
		End Set
	End Property
	Public Property Engine() As DccEngine
		Get
			' The engine is reachable only through the owning list, so a detached set, or a list
			' without an engine, yields Nothing.
			Return If(Me.m_Lista Is Nothing OrElse Me.m_Lista.Engine Is Nothing, Nothing, Me.m_Lista.Engine)
		End Get
		Set(ByVal value As DccEngine)
      ' Attaching to an engine means joining that engine's CVSets list; Nothing detaches the set.
      If value Is Nothing Then Lista = Nothing Else Lista = value.CVSets
		End Set
	End Property

	''' <summary>
	''' Created with this set as owner; the deserialization constructor replaces it with the stored
	''' list.
	''' </summary>
	Private ReadOnly m_Grupy As New CVSetGroup_List(Me)
	Public ReadOnly Property Grupy() As CVSetGroup_List
		Get
			Return Me.m_Grupy
		End Get
	End Property

	Private m_Nazwa As String
	Public Property Nazwa() As String
		Get
			Return Me.m_Nazwa
		End Get
    Set(ByVal Value As String)
      ' VB string comparison treats Nothing and "" as equal, so switching between them neither
      ' stores the value nor marks the set dirty; Opis and Autor behave the same way.
      If m_Nazwa <> Value Then
        m_Nazwa = Value : UstawDirty()
      End If
    End Set
	End Property
  ''' <summary>
  ''' Renames only when another set in the same list already has this name; a detached set is left
  ''' alone.
  ''' </summary>
  Public Sub Nazwa_ZmienNaUnikalna()
    If Lista Is Nothing Then Exit Sub
    Dim fUnikalna As Boolean = True
    For Each cvs As CVSet In Lista
      If cvs IsNot Me AndAlso cvs.Nazwa = Nazwa Then fUnikalna = False : Exit For
    Next
    If fUnikalna = False Then
      Dim BaseNazwa As String = If(Nazwa, "")
      ' Trailing digits and spaces are stripped to get the base, so "Set 2" and "Set12 " both
      ' become "Set".
      Do Until BaseNazwa.Length = 0
        Dim ch As Char = BaseNazwa.Chars(BaseNazwa.Length - 1)
        If Not Char.IsDigit(ch) AndAlso ch <> " "c Then Exit Do
        BaseNazwa = BaseNazwa.Substring(0, BaseNazwa.Length - 1)
      Loop
      ' The first candidate is the bare base, then "base 2", "base 3" and so on. Example: this set
      ' and another are both "Set" and "Set 2" also exists, so "Set" and "Set 2" are taken and
      ' "Set 3" is assigned. An empty or Nothing name tries "", then " 2".
      For Counter As Integer = 1 To 1073741822
        Dim NewNazwa As String = If(Counter = 1, BaseNazwa, BaseNazwa & " " & Counter)
        fUnikalna = True
        For Each cvs As CVSet In Lista
          If cvs IsNot Me AndAlso cvs.Nazwa = NewNazwa Then fUnikalna = False : Exit For
        Next
        If Not fUnikalna Then Continue For
        Nazwa = NewNazwa
        Exit Sub
      Next
      ' Reached only when every candidate up to the loop bound is taken.
      Throw New ApplicationException("Nazwa_ZmianNaUnikalna: Too much CVSets!")
    End If
  End Sub

  Private m_Opis As String
	Public Property Opis() As String
		Get
			Return Me.m_Opis
		End Get
    Set(ByVal Value As String)
      If m_Opis <> Value Then
        m_Opis = Value : UstawDirty()
      End If
    End Set
	End Property

	Private m_Autor As String
	Public Property Autor() As String
		Get
			Return Me.m_Autor
		End Get
    Set(ByVal Value As String)
      If m_Autor <> Value Then
        m_Autor = Value : UstawDirty()
      End If
    End Set
	End Property

  ''' <summary>
  ''' Content version of the set: written as the "Version" XML attribute and the "NrWersji"
  ''' serialization key, and separate from the serialization form version.
  ''' </summary>
  Private m_Wersja As Integer
  Public Property Wersja() As Integer
    Get
      Return m_Wersja
    End Get
    Set(ByVal value As Integer)
      If m_Wersja <> value Then
        m_Wersja = value : UstawDirty()
      End If
    End Set
  End Property


#Region " Serialization "

  Public Sub New()
  End Sub
  ''' <summary>
  ''' Keys must match those written by GetObjectData. The content version comes from "NrWersji"
  ''' because "Wersja" holds the form version.
  ''' </summary>
  Protected Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
    Dim Wersja As Integer = info.GetInt32("Wersja")
    Me.m_Lista = DirectCast(info.GetValue("Lista", GetType(CVSet_List)), CVSet_List)
    ' Replaces the group list made by the field initializer.
    Me.m_Grupy = DirectCast(info.GetValue("Grupy", GetType(CVSetGroup_List)), CVSetGroup_List)
    Me.m_Nazwa = info.GetString("Nazwa")
    Me.m_Opis = info.GetString("Opis")
    Me.m_Autor = info.GetString("Autor")
    Me.m_Wersja = info.GetInt32("NrWersji")
  End Sub
  <System.Security.Permissions.SecurityPermission(System.Security.Permissions.SecurityAction.Demand, SerializationFormatter:=True)> _
  Public Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext) Implements System.Runtime.Serialization.ISerializable.GetObjectData
    ' The back-reference to the owning list is serialized together with the set.
    info.AddValue("Lista", Me.m_Lista, GetType(CVSet_List))
    info.AddValue("Grupy", Me.m_Grupy, GetType(CVSetGroup_List))
    info.AddValue("Nazwa", Me.m_Nazwa)
    info.AddValue("Opis", Me.m_Opis)
    info.AddValue("Autor", Me.m_Autor)
    info.AddValue("NrWersji", Me.m_Wersja)
    info.AddValue("Wersja", 1)  'Serialization Form version, not CVSet content version!
  End Sub

  ''' <summary>
  ''' The copy gets no Lista, so it is detached and its setters mark nothing dirty. Groups are
  ''' copied through CloneTo into the copy's own group list.
  ''' </summary>
  Public Function Clone() As Object Implements ICloneable.Clone
    Dim Result As New CVSet
    Me.Grupy.CloneTo(Result.Grupy)
    Result.Nazwa = Me.Nazwa
    Result.Opis = Me.Opis
    Result.Autor = Me.Autor
    Result.Wersja = Me.Wersja
    Return Result
  End Function

#End Region

#Region " IO XML "

  ''' <summary>
  ''' Attributes are written before any child element because XmlWriter cannot add attributes once
  ''' element content has started. Name and Description go out as language-0 text, and the Group
  ''' section is left out when there are no groups.
  ''' </summary>
  Public Sub XMLSave(ByVal x As System.Xml.XmlWriter)
    x.WriteStartElement("CVs")
    With x
      .WriteAttributeString("Author", Me.Autor)
      .WriteAttributeString("Version", XmlConvert.ToString(Me.Wersja))
      ExportTextToXML(x, "Name", Me.Nazwa)
      ExportTextToXML(x, "Description", Me.Opis)
      If Me.Grupy.Count > 0 Then Me.Grupy.XMLSave(x)
    End With
    x.WriteEndElement()
  End Sub
  Public Sub XMLSave(ByVal FileName As String)
    ' Encoding.Default is the system's ANSI code page; CloseOutput releases the file when the
    ' writer is disposed.
    Dim ws As New System.Xml.XmlWriterSettings() With {.Indent = True, .CloseOutput = True, .Encoding = System.Text.Encoding.Default}
    Using sw As System.Xml.XmlWriter = System.Xml.XmlWriter.Create(FileName, ws)
      sw.WriteStartDocument()
      XMLSave(sw)
      sw.WriteEndDocument()
      sw.Close()
    End Using
  End Sub
  ''' <summary>
  ''' The reader must be on the CVs start tag. Missing attributes leave the defaults, and unknown
  ''' child elements are skipped whole. On return the reader is on the CVs end tag, or still on the
  ''' element if it was empty, so the caller must advance past it.
  ''' </summary>
  Public Shared Function XMLLoad(ByVal x As System.Xml.XmlReader) As CVSet
    If x.Name <> "CVs" Then Throw New ApplicationException("x.Name isn't 'CVs'")
    Dim Result As New CVSet()
    Dim v As String
    v = x.GetAttribute("Author") : If Not v Is Nothing Then Result.Autor = v
    v = x.GetAttribute("Version") : If Not v Is Nothing Then Result.Wersja = XmlConvert.ToInt32(v)
    If Not x.IsEmptyElement Then
      x.ReadStartElement()
      ' Each pass handles one child. The Name and Description readers stop on that child's end
      ' tag, and Skip then acts as a plain Read past it.
      Do Until x.NodeType = XmlNodeType.EndElement
        If x.NodeType = XmlNodeType.Element Then
          Select Case x.Name
            Case "Name"
              Result.Nazwa = ImportTextFromXML(x)
            Case "Description"
              Result.Opis = ImportTextFromXML(x)
            Case "Group"
              Result.Grupy.Add(CVSetGroup.XMLLoad(x))
          End Select
        End If
        x.Skip()
      Loop
    End If
    Return Result
  End Function
  Public Shared Function XMLLoad(ByVal FileName As String) As CVSet
    Dim Result As New CVSet
    Dim rs As New System.Xml.XmlReaderSettings
    Using sr As System.Xml.XmlReader = System.Xml.XmlReader.Create(FileName, rs)
      ' MoveToContent steps over the XML declaration, comments and whitespace to reach the root
      ' element.
      sr.MoveToContent()
      If sr.Name <> "CVs" Then Throw New ApplicationException(My.Resources.CVSet_List_ImportXML_NoCVs)
      Result = XMLLoad(sr)
    End Using
    Return Result
  End Function

  Public Class WWW_Velvator_FileInfo
    Public Name As String
    Public Url As String
    Public Format As String
    Public Overrides Function ToString() As String
      Return Name
    End Function
  End Class
  ''' <summary>
  ''' Downloads the list, then turns each File child of the Files root into a WWW_Velvator_FileInfo.
  ''' Attribute names are case-sensitive, so the lowercase "url" must match exactly; for example
  ''' &lt;File Name="A" url="a.xml" Format="XML"/&gt; gives Name "A", Url "a.xml", Format "XML".
  ''' </summary>
  Public Shared Function WWW_Velvator_ImportList() As List(Of WWW_Velvator_FileInfo)
    Dim fn As String = My.Computer.FileSystem.SpecialDirectories.Temp & "\VelteVo_FileList.xml"
    ' Arguments: no credentials, no progress UI (Mono's dialog throws), 100 second timeout, and any
    ' earlier download at the same temp path is overwritten.
    My.Computer.Network.DownloadFile(WWW_URL & WWW_FILELIST, fn, "", "", False, 100000, True) 'Teraz hasło nie jest wymagane!
    Dim l As New List(Of WWW_Velvator_FileInfo)
    Using x As System.Xml.XmlReader = System.Xml.XmlReader.Create(fn)
      ' Throws an XmlException when the root element is not Files.
      x.ReadStartElement("Files")
      ' Skip moves from sibling to sibling; after the root's end tag it reaches EOF and ends the
      ' loop.
      Do Until x.EOF
        If x.NodeType = XmlNodeType.Element AndAlso x.Name = "File" Then
          Dim f As New WWW_Velvator_FileInfo()
          f.Name = x.GetAttribute("Name")
          With f
            ' Only Name is required; Url and Format may stay Nothing.
            If f.Name Is Nothing Then Throw New ApplicationException("Missing 'Name' attribute of 'File' node") Else .Url = x.GetAttribute("url")
            .Format = x.GetAttribute("Format")
            l.Add(f)
          End With
        End If
        x.Skip()
      Loop
    End Using

    Return l
  End Function
  Public Shared Function WWW_Velvator_Import(ByVal FileInfo As WWW_Velvator_FileInfo) As CVSet
    Dim fn As String = My.Computer.FileSystem.SpecialDirectories.Temp & "\VelteVo_File"
    ' A relative Url is resolved against WWW_URL and an absolute one is used as is. The file goes
    ' to a fixed path without extension, overwriting any earlier download.
    My.Computer.Network.DownloadFile(New Uri(New Uri(WWW_URL), FileInfo.Url), fn, "", "", False, 100000, True) 'Teraz hasło nie jest wymagane!
    ' Format is matched exactly and case-sensitively. For the Prolok format, the list entry's Name
    ' becomes the set's name.
    Select Case FileInfo.Format
      Case "XML" : Return XMLLoad(fn)
      Case "Prolok" : Return ImportFromProlok(fn, FileInfo.Name)
      Case Else : Throw New ApplicationException("Unknown file type: " & FileInfo.Format)
    End Select
  End Function

  '# System JMRI
  Public Class WWW_JMRI_FileInfo
    Public Name As String
    Public Url As String
    Public Description As String
    Public Overrides Function ToString() As String
      Return Name
    End Function
  End Class
  ''' <summary>
  ''' The trailing slash matters: "sub/x.xml" resolves beneath this folder instead of replacing its
  ''' last path segment.
  ''' </summary>
  Const WWW_URL As String = "http://download.example/CVSets/"
  Const WWW_FILELIST As String = "Files.xml"
  Const JMRI_URL As String = "http://jmri.sourceforge.net/xml/"
  Const JMRI_SUBDIR As String = "decoders/"
  Const JMRI_FILELIST As String = "decoderIndex.xml"
  ''' <summary>
  ''' Walks decoderIndex-config &gt; decoderIndex &gt; familyList &gt; family &gt; model. A family
  ''' whose models carry no "model" attribute is dropped.
  ''' </summary>
  Public Shared Function WWW_JMRI_ImportList() As List(Of WWW_JMRI_FileInfo)
    'http://jmri.sourceforge.net/xml/decoderIndex.xml
    Dim fn As String = My.Computer.FileSystem.SpecialDirectories.Temp & "\JRMI_FileList.xml"
    My.Computer.Network.DownloadFile(JMRI_URL & JMRI_FILELIST, fn, "", "", False, 100000, True)
    Dim l As New List(Of WWW_JMRI_FileInfo)
    Using x As New XmlTextReader(fn)
      ' With no resolver, external DTDs or entities referenced by the file are not fetched.
      x.XmlResolver = Nothing
      x.ReadStartElement("decoderIndex-config")
      Do Until x.EOF
        ' Each nested loop ends on its parent's end tag, and the Skip that follows steps past that
        ' tag; empty containers are skipped whole.
        If x.NodeType = XmlNodeType.Element AndAlso x.Name = "decoderIndex" AndAlso Not x.IsEmptyElement Then
          x.ReadStartElement()
          Do Until x.NodeType = XmlNodeType.EndElement
            If x.NodeType = XmlNodeType.Element AndAlso x.Name = "familyList" AndAlso Not x.IsEmptyElement Then
              x.ReadStartElement()
              Do Until x.NodeType = XmlNodeType.EndElement
                If x.NodeType = XmlNodeType.Element AndAlso x.Name = "family" Then
                  Dim mfg As String = x.GetAttribute("mfg")
                  Dim fle As String = x.GetAttribute("file")
                  Dim nme As String = x.GetAttribute("name")
                  Dim mdl As New System.Text.StringBuilder
                  If Not x.IsEmptyElement Then
                    x.ReadStartElement()
                    Do Until x.NodeType = XmlNodeType.EndElement
                      If x.NodeType = XmlNodeType.Element AndAlso x.Name = "model" Then
                        Dim m As String = x.GetAttribute("model")
                        If Not m Is Nothing Then
                          If mdl.Length > 0 Then mdl.Append(", ")
                          mdl.Append(m)
                        End If
                      End If
                      x.Skip()
                    Loop
                  End If
                  ' Example: mfg "A", name "B", models "X" and "Y" give Name "A - B" and
                  ' Description "Models: X, Y".
                  If mdl.Length > 0 Then
                    Dim f As New WWW_JMRI_FileInfo()
                    f.Name = mfg & " - " & nme
                    ' The family's file attribute is taken as a path under the decoders folder.
                    f.Url = JMRI_URL & JMRI_SUBDIR & fle
                    f.Description = "Models: " & mdl.ToString
                    l.Add(f)
                  End If
                End If
                x.Skip()
              Loop
            End If
            x.Skip()
          Loop
        End If
        x.Skip()
      Loop
    End Using
    Return l
  End Function
  Public Shared Function WWW_JMRI_Import(ByVal FileInfo As WWW_JMRI_FileInfo) As CVSet
    Dim fn As String = My.Computer.FileSystem.SpecialDirectories.Temp & "\JMRI_File.xml"
    ' Url is already absolute, built from JMRI_URL, so the WWW_URL base has no effect on it.
    My.Computer.Network.DownloadFile(New Uri(New Uri(WWW_URL), FileInfo.Url), fn, "", "", False, 100000, True)
    Return ImportFromJMRIXML(fn)
  End Function
  ''' <summary>
  ''' Every variable goes into the first group, named "CV". Only version, decoder family and
  ''' variable data are read, and other elements are skipped.
  ''' </summary>
  Public Shared Function ImportFromJMRIXML(ByVal FileName As String) As CVSet
    Dim Result As New CVSet
    If Result.Grupy.Count = 0 Then Result.Grupy.AddNew.Nazwa = "CV"
    Using x As New XmlTextReader(FileName)
      x.XmlResolver = Nothing
      x.ReadStartElement("decoder-config")
      Do Until x.EOF
        Dim v As String
        If x.NodeType = XmlNodeType.Element Then
          Select Case x.Name
            Case "version"
              ' Version entries are prepended newest-first: version 1 by A, then version 2 by B,
              ' give "V2-B; V1-A".
              If String.IsNullOrEmpty(Result.Autor) Then Result.Autor = "" Else Result.Autor = "; " & Result.Autor
              Result.Autor = "V" & x.GetAttribute("version") & "-" & x.GetAttribute("author") & Result.Autor
            Case "decoder"
              If Not x.IsEmptyElement Then
                x.ReadStartElement()
                Do Until x.NodeType = XmlNodeType.EndElement
                  If x.NodeType = XmlNodeType.Element Then
                    Select Case x.Name
                      Case "family" : v = x.GetAttribute("name") : Dim m As String = x.GetAttribute("mfg") : Result.Nazwa = m & " - " & v
                      Case "variables"
                        If Not x.IsEmptyElement Then
                          x.ReadStartElement()
                          Do Until x.NodeType = XmlNodeType.EndElement
                            If x.NodeType = XmlNodeType.Element AndAlso x.Name = "variable" Then
                              Dim cvn As Integer = CInt(x.GetAttribute("CV"))
                              ' FindCV searches all groups, so several variables for the same CV
                              ' number merge into one entry.
                              Dim cv As CVSetCV = Result.FindCV(cvn)
                              If cv Is Nothing Then
                                cv = Result.Grupy(0).CVs.AddNew
                                cv.Numer = cvn
                              End If
                              Dim cmret As String = x.GetAttribute("mask")
                              Dim clabel As String = x.GetAttribute("label")
                              Dim citem As String = x.GetAttribute("item")
                              Dim cdefval As String = x.GetAttribute("default")
                              Dim ccomment As String = x.GetAttribute("comment")
                              ' The item text is preferred as the CV name, with the label as
                              ' fallback.
                              If String.IsNullOrEmpty(citem) Then citem = clabel
                              'Pobierz maskę
                              If cmret Is Nothing Then
                                ' Without a mask the variable describes the whole CV, so Name and
                                ' Opis are replaced and earlier text for that CV is discarded.
                                cv.Name = citem
                                cv.Opis = clabel & vbNewLine
                              Else
                                ' Masked variables accumulate: the name is set only once and each
                                ' one adds its own paragraph.
                                If String.IsNullOrEmpty(cv.Name) Then cv.Name = "CV" & cvn & " - flags (" & clabel & "...)"
                                If String.IsNullOrEmpty(cv.Opis) Then cv.Opis = "" Else cv.Opis &= vbNewLine & vbNewLine
                                cv.Opis &= "Bit(s): "
                                Dim b As Integer = 0
                                ' The mask is read right to left, with the rightmost character as
                                ' bit 0. Example: "XXXXXVVX" adds "2(1) 3(2) ", each bit shown
                                ' 1-based and then 0-based.
                                For p As Integer = cmret.Length - 1 To 0 Step -1
                                  If cmret.Substring(p, 1) = "V" Then
                                    cv.Opis &= (b + 1) & "(" & b & ") "
                                  End If
                                  b += 1
                                Next
                                cv.Opis &= " - " & clabel & vbNewLine
                              End If
                              If Not x.IsEmptyElement Then
                                x.ReadStartElement()
                                Do Until x.NodeType = XmlNodeType.EndElement
                                  If x.NodeType = XmlNodeType.Element AndAlso x.Name = "enumVal" Then
                                    x.ReadStartElement()
                                    Dim i As Integer = 0
                                    Do Until x.NodeType = XmlNodeType.EndElement
                                      If x.NodeType = XmlNodeType.Element AndAlso x.Name = "enumChoice" Then
                                        Dim vr As String = x.GetAttribute("value")
                                        ' A value attribute resets the counter; otherwise
                                        ' numbering continues, so three plain choices give 0, 1,
                                        ' 2, and a value="5" choice followed by a plain one gives
                                        ' 5, 6.
                                        If Not vr Is Nothing Then i = CInt(vr)
                                        cv.Opis &= i & " - " & x.GetAttribute("choice") & vbNewLine
                                        i += 1
                                      End If
                                      x.Skip()
                                    Loop
                                  End If
                                  x.Skip()
                                Loop
                              End If
                              ' Default and comment text are appended after any enumerated
                              ' choices.
                              If Not cdefval Is Nothing Then cv.Opis &= "Default: " & cdefval & vbNewLine
                              If Not ccomment Is Nothing Then cv.Opis &= ccomment & vbNewLine
                            End If
                            x.Skip()
                          Loop
                        End If
                    End Select
                  End If
                  x.Skip()
                Loop
              End If
          End Select
        End If
        x.Skip()
      Loop
    End Using
    Return Result
  End Function

#End Region

#Region " IO Prolok "
  ''' <summary>
  ''' Tracks the section being read; in None, lines are ignored until the next known header.
  ''' </summary>
  Private Enum Prolok_Mode
    None
    DefaultData
    Description
    Bitmaps
  End Enum

  ''' <summary>
  ''' Name defaults to the file name with its extension. The file is opened read-only and others may
  ''' still read it.
  ''' </summary>
  Public Shared Function ImportFromProlok(ByVal FileName As String, Optional ByVal Name As String = Nothing) As CVSet
    Using str As System.IO.FileStream = New System.IO.FileStream(FileName, IO.FileMode.Open, IO.FileAccess.Read, IO.FileShare.Read)
      If Name Is Nothing Then
        Return ImportFromProlok(str, System.IO.Path.GetFileName(FileName))
      Else
        Return ImportFromProlok(str, Name)
      End If
    End Using
  End Function
  ''' <summary>
  ''' The StreamReader owns the stream and closes it on disposal, so the caller cannot reuse str
  ''' afterwards.
  ''' </summary>
  Public Shared Function ImportFromProlok(ByVal str As System.IO.Stream, ByVal Name As String) As CVSet

    Dim Result As New CVSet
    Result.Nazwa = Name
    Result.Autor = "Prolok"
    With Result.Grupy.AddNew
      .Nazwa = My.Resources.CVSet_ImportFromProlok_GroupName
      .Rozwin = True
    End With
    Dim g As CVSetGroup = Result.Grupy(0)

    Using sr As New System.IO.StreamReader(str)
      Dim pmode As Prolok_Mode = Prolok_Mode.None
      Dim PoprawnyPlik As Boolean = False
      Do Until sr.EndOfStream
        Dim l As String = sr.ReadLine
        ' A header is recognised only when "[" is the first character; the trimmed line is
        ' compared, and an unknown header switches to None.
        If l.StartsWith("[") Then
          Select Case l.Trim
            Case "[DecoderData]" : pmode = Prolok_Mode.DefaultData : PoprawnyPlik = True
            Case "[Description]" : pmode = Prolok_Mode.Description : PoprawnyPlik = True
            Case "[Bitmaps]" : pmode = Prolok_Mode.Bitmaps : PoprawnyPlik = True
            Case Else : pmode = Prolok_Mode.None
          End Select
        ElseIf pmode = Prolok_Mode.None Then
        Else
          Dim i As Integer = l.IndexOf("=")
          ' Data lines must start with "CV" and contain "="; others are ignored. Example: "CV29=6"
          ' gives CV 29 with value "6". A non-numeric number such as "CVx=1" makes Convert.ToInt32
          ' throw FormatException.
          If i >= 0 AndAlso l.StartsWith("CV") Then
            Dim v As String = l.Substring(i + 1) 'Wartość po prawej stronie "="
            i = Convert.ToInt32(l.Substring(2, i - 2)) 'Numer CV, korzystając z tego, że pierwsze 2 litery to "CV"
            Dim cv As CVSetCV = Nothing
            ' The same CV number seen in several sections merges into one entry.
            For Each x As CVSetCV In g.CVs
              If x.Numer = i Then cv = x : Exit For
            Next
            If cv Is Nothing Then cv = g.CVs.AddNew : cv.Numer = i
            Select Case pmode
              Case Prolok_Mode.DefaultData : cv.Opis &= My.Resources.CVSet_ImportFromProlok_Desc1 & " " & v & vbNewLine & vbNewLine
              Case Prolok_Mode.Description : cv.Name = v : cv.Opis &= My.Resources.CVSet_ImportFromProlok_Desc2 & " " & v & vbNewLine & vbNewLine
              Case Prolok_Mode.Bitmaps
                ' Labels are split on "|" and numbered by position from 1, with surrounding quotes
                ' trimmed: "A||C" adds entries for bits 1 and 3.
                Dim Labels() As String = v.Split("|"c)
                For p As Integer = 0 To Labels.GetUpperBound(0)
                  If Not Labels(p) Is Nothing AndAlso Labels(p).Length > 0 Then
                    If cv.Opis.Length > 0 Then cv.Opis &= vbNewLine
                    cv.Opis &= String.Format(My.Resources.CVSet_ImportFromProlok_Desc3, p + 1, Labels(p).Trim(""""c))
                  End If
                Next
            End Select
          End If
        End If
      Loop
      ' The file is rejected only after reading it all, and only if no known section header
      ' appeared.
      If Not PoprawnyPlik Then Throw New ApplicationException(My.Resources.CVSet_ImportFromProlok_WrongFile)
    End Using

    Return Result
  End Function

#End Region

#Region " Helper Functions "

  Public Shared Sub ExportTextToXML(ByVal x As XmlWriter, ByVal Name As String, ByVal s As String)
    x.WriteStartElement(Name)
    ExportTextToXML(x, s)
    x.WriteEndElement()
  End Sub

  ''' <summary>
  ''' Writes a single Language entry numbered "0", the default that ImportTextFromXML falls back on.
  ''' </summary>
  Public Shared Sub ExportTextToXML(ByVal x As XmlWriter, ByVal s As String)
    x.WriteStartElement("Language")
    x.WriteAttributeString("Number", "0")
    x.WriteString(s)
    x.WriteEndElement()
  End Sub

  ''' <summary>
  ''' Prefers the Language entry numbered like the current UI language, then entry "0". The reader
  ''' is left on the element's end tag, or on the element if it was empty, for the caller's Skip.
  ''' </summary>
  Public Shared Function ImportTextFromXML(ByVal x As XmlReader) As String
    Dim ResultCur As String = Nothing
    Dim ResultDef As String = Nothing
    ' The UI culture's KeyboardLayoutId serves as the language number.
    Dim CurLang As Integer = My.Application.UICulture.KeyboardLayoutId
    If Not x.IsEmptyElement Then
      x.ReadStartElement()
      Do Until x.NodeType = XmlNodeType.EndElement
        If x.NodeType = XmlNodeType.Element AndAlso x.Name = "Language" Then
          Dim ln As String = x.GetAttribute("Number")
          If Not ln Is Nothing AndAlso Not x.IsEmptyElement Then
            x.ReadStartElement()
            If ln = "0" Then
              ' XML parsing turns line breaks into LF, so they are restored to CRLF.
              ResultDef = x.ReadContentAsString.Replace(vbLf, vbCrLf)
            ElseIf Convert.ToInt32(ln) = CurLang Then
              ResultCur = x.ReadContentAsString.Replace(vbLf, vbCrLf)
            Else
              x.ReadContentAsString() 'Ignoruj inny język
            End If
          End If
        End If
        x.Skip()
      Loop
    End If
    ' Returns Nothing when neither the current language nor language 0 is present.
    If Not ResultCur Is Nothing Then Return ResultCur Else Return ResultDef
  End Function

  Public Overrides Function ToString() As String
    Return Me.m_Nazwa
  End Function

  ''' <summary>
  ''' The list is marked dirty first, then told which item changed.
  ''' </summary>
  Public Sub UstawDirty()
    If Me.m_Lista Is Nothing Then Exit Sub
    Me.m_Lista.UstawDirty()
    InformujOZmianiach()
  End Sub
  Public Sub InformujOZmianiach()
    If Me.m_Lista Is Nothing Then Exit Sub
    Me.m_Lista.OnItemChanged(Me)
  End Sub

  ''' <summary>
  ''' Returns the first match in group order, then CV order, or Nothing.
  ''' </summary>
  Public Function FindCV(ByVal Number As Integer) As CVSetCV
    For Each g As CVSetGroup In Grupy
      For Each cv As CVSetCV In g.CVs
        If cv.Numer = Number Then Return cv
      Next
    Next
    Return Nothing
  End Function

#End Region

End Class
