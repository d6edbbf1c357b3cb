''' <summary>
''' Collects the settings for three-dimensional flow lines on a form and turns them into start
''' points, either as a count typed by hand or as nodes picked from a results file. SpecSet copies
''' the controls into shared variables and test-opens both files. Button1 then reads the structure
''' file and, in automatic mode, runs FLSetData before handing over to FL3LDat2. FLSetData reads
''' node velocities into Tfp and marks candidate nodes in KFLpoint through CfileInputIVU or
''' CfileInput2U. It then thins those marks and fills KFcolor, NPstart and the start coordinates.
''' Nflowb and KindFLSetb keep the count and mode seen at load, so SpecSet can detect changes.
''' </summary>
Public Class FL3LDat1
  ''' <summary>
  ''' Per-node flag indexed 1 to Npoint; after FLSetData a value above zero marks a node chosen as a
  ''' flow-line start point.
  ''' </summary>
  Dim KFLpoint() As Integer
  '---------------------------------------------------------------------------
  Private Sub ADatSet()
    ' Grows the start-point arrays from Nflowb to Nflow entries while keeping entries 1 to Nflowb.
    ' ReDim without Preserve clears an array, so old values are copied into local arrays first and
    ' copied back afterwards. New entries stay zero: with Nflowb 3 and Nflow 5, entries 1 to 3
    ' survive and entries 4 and 5 are 0.
    Dim Nflow2 As Integer
    Dim KFcolorb(), NPstartb() As Integer
    Dim Xstartb(), Ystartb(), Zstartb() As Single
    ReDim KFcolorb(Nflowb), NPstartb(Nflowb)
    ReDim Xstartb(Nflowb), Ystartb(Nflowb), Zstartb(Nflowb)
    For Nflow2 = 1 To Nflowb
      KFcolorb(Nflow2) = KFcolor(Nflow2)
      NPstartb(Nflow2) = NPstart(Nflow2)
      Xstartb(Nflow2) = Xstart(Nflow2) : Ystartb(Nflow2) = Ystart(Nflow2)
      Zstartb(Nflow2) = Zstart(Nflow2)
    Next Nflow2
    '
    ReDim KFcolor(Nflow), NPstart(Nflow)
    ReDim Xstart(Nflow), Ystart(Nflow), Zstart(Nflow)
    For Nflow2 = 1 To Nflowb
      KFcolor(Nflow2) = KFcolorb(Nflow2)
      NPstart(Nflow2) = NPstartb(Nflow2)
      Xstart(Nflow2) = Xstartb(Nflow2) : Ystart(Nflow2) = Ystartb(Nflow2)
      Zstart(Nflow2) = Zstartb(Nflow2)
    Next Nflow2
  End Sub
  '---------------------------------------------------------------------------
  Private Sub CfileInput2U(ByVal fxx As String)
    ' Reads node velocities into Tfp and marks in KFLpoint each node of every listed face whose
    ' flux value is negative. When Mstat is 0 the velocity block is found by its header; otherwise
    ' it is found by the time-mesh line whose second field is 1. Ivisc is 8 only for KindElem 0,
    ' so for other element kinds no node is marked.
    Dim Fs, Header As String
    Dim Np As Integer, Kp, Icord, KsurfNo1, KsurfNo2 As Integer
    Dim Ivisc, Ich As Integer
    Dim SplitString() As String
    '
    If KindElem = 0 Then Ivisc = 8
    '
    For Np = 1 To Npoint : KFLpoint(Np) = 0 : Next Np
    Dim srF1 As New System.IO.StreamReader(fxx)
    '
    If Mstat = 0 Then
      Header = "＊＊ 速度・圧力等の出力 ＊＊"
      While Not Fs = Header
        ' A file without the header ends the search with an error instead of reading on past its end.
        Fs = srF1.ReadLine : If Fs Is Nothing Then srF1.Close() : Throw New IO.EndOfStreamException(Header)
      End While
      ' One line after the header is skipped before the Npoint node lines.
      Fs = srF1.ReadLine
      For Np = 1 To Npoint
        ' Each node owns three consecutive Tfp slots starting at 3*Np-2, so node 2 fills Tfp(4),
        ' Tfp(5) and Tfp(6); field 0 of the line is not read.
        Ich = 3 * Np - 2
        Fs = srF1.ReadLine
        SplitString = Fs.Split(CChar(","))
        Tfp(Ich) = CSng(SplitString(1))
        Tfp(Ich + 1) = CSng(SplitString(2))
        Tfp(Ich + 2) = CSng(SplitString(3))
      Next Np
    Else
      While True
        ' Lines are read until the first field is the time-mesh label and the second is 1, which
        ' takes the first time step.
        Fs = srF1.ReadLine : SplitString = Fs.Split(CChar(","))
        If (SplitString(0) = "＜時間メッシュ番号、時間＞") AndAlso _
          (CInt(SplitString(1)) = 1) Then Exit While
      End While
      ' Two lines are skipped after that label before the node lines.
      Fs = srF1.ReadLine : Fs = srF1.ReadLine
      For Np = 1 To Npoint
        Ich = 3 * Np - 2
        Fs = srF1.ReadLine
        SplitString = Fs.Split(CChar(","))
        Tfp(Ich) = CSng(SplitString(1))
        Tfp(Ich + 1) = CSng(SplitString(2))
        Tfp(Ich + 2) = CSng(SplitString(3))
      Next Np
    End If
    Header = "＊＊ 要素面の流出入量の出力 ＊＊"
    While Not Fs = Header
      Fs = srF1.ReadLine : If Fs Is Nothing Then srF1.Close() : Throw New IO.EndOfStreamException(Header)
    End While
    Fs = srF1.ReadLine
    While True
      ' The face list ends at the first line whose first field is seven characters or longer, so
      ' any number in that field must be shorter. Field 3 holds the value whose sign decides
      ' whether the face's nodes are marked.
      Fs = srF1.ReadLine : SplitString = Fs.Split(CChar(",")) : If Len(SplitString(0)) >= 7 Then Exit While
      KsurfNo1 = CInt(SplitString(0)) : KsurfNo2 = CInt(SplitString(1))
      If CSng(SplitString(3)) < 0.0! Then
        ' Fields 0 and 1 form the same pair that FLSetData passes to SurfaceSet as element and
        ' face, and the face's nodes are then read from KsurfPoint.
        If KindElem = 0 Then SurfaceSet(KsurfNo1, KsurfNo2, KsurfPoint)
        For Icord = 1 To Ivisc
          Kp = KsurfPoint(Icord)
          KFLpoint(Kp) = 1
        Next Icord
      End If
    End While
    srF1.Close()
  End Sub
  '----------------------------------------------------------------------------
  Private Sub CfileInputIVU(ByVal fxx As String)
    ' Follows the same steps as CfileInput2U, but takes the velocities from the node block. It
    ' does not clear KFLpoint, relying on the fresh ReDim in FLSetData. Afterwards it keeps only
    ' marked nodes that are listed in NrestP or lie on faces listed in KsurfRest or KsurfFlux.
    Dim Fs, Header As String
    Dim Nflow2, Np As Integer, Kp, Icord, KsurfNo1, KsurfNo2 As Integer
    Dim KNostart, Icheck, IvisP, Ich As Integer
    Dim SplitString() As String
    '
    If KindElem = 0 Then IvisP = 8
    '
    Dim srF1 As New System.IO.StreamReader(fxx)
    Header = "＊＊ 節点の結果出力 ＊＊"
    While Not Fs = Header
      Fs = srF1.ReadLine : If Fs Is Nothing Then srF1.Close() : Throw New IO.EndOfStreamException(Header)
    End While
    Fs = srF1.ReadLine
    For Np = 1 To Npoint
      Ich = 3 * Np - 2
      Fs = srF1.ReadLine
      SplitString = Fs.Split(CChar(","))
      ' Velocities here come from fields 2 to 4, not from fields 1 to 3 as in CfileInput2U.
      Tfp(Ich) = CSng(SplitString(2))
      Tfp(Ich + 1) = CSng(SplitString(3))
      Tfp(Ich + 2) = CSng(SplitString(4))
    Next Np
    Header = "＊＊ 要素面の流出入量の出力 ＊＊"
    While Not Fs = Header
      Fs = srF1.ReadLine : If Fs Is Nothing Then srF1.Close() : Throw New IO.EndOfStreamException(Header)
    End While
    Fs = srF1.ReadLine
    While True
      Fs = srF1.ReadLine : SplitString = Fs.Split(CChar(",")) : If Len(SplitString(0)) >= 7 Then Exit While
      KsurfNo1 = CInt(SplitString(0)) : KsurfNo2 = CInt(SplitString(1))
      If CSng(SplitString(3)) < 0.0! Then
        If KindElem = 0 Then SurfaceSet(KsurfNo1, KsurfNo2, KsurfPoint)
        For Icord = 1 To IvisP
          Kp = KsurfPoint(Icord)
          KFLpoint(Kp) = 1
        Next Icord
      End If
    End While
    srF1.Close()
    '
    If NboundP > 0 Then
      For Nflow2 = 1 To NboundP
        KNostart = NrestP(Nflow2)
        If KFLpoint(KNostart) > 0 Then KFLpoint(KNostart) = -1
      Next Nflow2
    End If
    If NboundS > 0 Then
      For Nflow2 = 1 To NboundS
        KsurfNo1 = KsurfRest(Nflow2, 1) : KsurfNo2 = KsurfRest(Nflow2, 2)
        If KindElem = 0 Then SurfaceSet(KsurfNo1, KsurfNo2, KsurfPoint)
        For Icheck = 1 To IvisP
          KNostart = KsurfPoint(Icheck) : If KFLpoint(KNostart) > 0 Then KFLpoint(KNostart) = -1
        Next Icheck
      Next Nflow2
    End If
    If Nflux > 0 Then
      For Nflow2 = 1 To Nflux
        KsurfNo1 = KsurfFlux(Nflow2, 1) : KsurfNo2 = KsurfFlux(Nflow2, 2)
        If KindElem = 0 Then SurfaceSet(KsurfNo1, KsurfNo2, KsurfPoint)
        For Icheck = 1 To IvisP
          KNostart = KsurfPoint(Icheck) : If KFLpoint(KNostart) > 0 Then KFLpoint(KNostart) = -1
        Next Icheck
      Next Nflow2
    End If
    ' Only -1 nodes become 1; marked nodes on none of the lists, and all unmarked nodes, become 0.
    For Np = 1 To Npoint
      If KFLpoint(Np) < 0 Then KFLpoint(Np) = 1 Else KFLpoint(Np) = 0
    Next Np
  End Sub
  ''---------------------------------------------------------------------------
  Private Sub Debug1()
    ' Writes a numbered list of the nodes with KFLpoint above zero to FL3LDat1debug1.dat in
    ' DirOpen, then halts at Stop.
    Dim I1, I2 As Integer, Fs, path As String, Kip As Integer
    Kip = FreeFile()
    path = DirOpen + "\FL3LDat1debug1.dat"
    FileOpen(Kip, path, OpenMode.Output)
    Fs = "始点No.、節点番号" : WriteLine(Kip, Fs)
    I1 = 0
    For I2 = 1 To Npoint
      If KFLpoint(I2) > 0 Then
        I1 = I1 + 1
        Fs = Str(I1) + ",  " + Str(I2) : PrintLine(Kip, Fs)
      End If
    Next I2
    FileClose(Kip)
    Stop
  End Sub
  ''---------------------------------------------------------------------------
  Public Sub FLSetData()
    Dim Np, Icheck, Is_, Kdoor, Kdoorb As Integer
    Dim IvisC, IvisP, Ielem As Integer
    '
    '  Initial Data Setting for 3-D flow line
    '   (Ver.020319)
    '   Input    :KindElem, Npoint, XYZdata(3,Npoint), Nelem
    '                       NNelem(Nelem,20), IPsort
    '            :Mstat, Nstep0, Utheta, Nq, Tfq(Nq,NpointQ)
    '            :IncVisc, Tfp(3*Npoint)
    '   Output   :Nflow, KFcolor(Nflow), NPstart(Nflow)
    '            :Xstart(Nflow), Ystart(Nflow), Zstart(Nflow)
    '            :KFLpoint(Npoint)
    '   Work     :KdrawElem(Nelem), KSelem(Nelem,6), KsurfPoint(9)
    '
    If KindElem = 0 Then IvisC = 8 : IvisP = 6
    ' KFLpoint starts all zero here, which CfileInputIVU relies on. For any KindElem other than 0,
    ' IvisC and IvisP stay 0, so the face loops below do nothing.
    ReDim Tfp(3 * Npoint), KFLpoint(Npoint)
    If IncVisc = 0 Then
      CfileInputIVU(Fy)
    Else
      CfileIn1U(Fy) : CfileInput2U(Fy)
    End If
    '
    ReDim KdrawElem(Nelem), KSelem(Nelem, 6)
    Dim Ksort(Npoint) As Integer
    ' Every element is flagged in KdrawElem before InnerCheck2 runs over elements 1 to Nelem; the
    ' face states are then read from KSelem.
    For Ielem = 1 To Nelem : KdrawElem(Ielem) = 1 : Next Ielem
    InnerCheck2(1, Nelem)
    '
    For Ielem = 1 To Nelem
      For Kdoor = 1 To IvisP
        ' A face with KSelem 0 whose eight nodes are all marked is set to -1, so the next pass
        ' skips it.
        If KSelem(Ielem, Kdoor) = 0 Then
          If KindElem = 0 Then SurfaceSet(Ielem, Kdoor, KsurfPoint)
          Kdoorb = 0
          For Icheck = 1 To IvisC
            If KFLpoint(KsurfPoint(Icheck)) = 0 Then
              Kdoorb = 1 : Exit For
            End If
          Next Icheck
          If Kdoorb = 0 Then KSelem(Ielem, Kdoor) = -1
        End If
      Next Kdoor
    Next Ielem
    '
    For Ielem = 1 To Nelem
      For Kdoor = 1 To IvisP
        ' Every node of a face still at 0, meaning one with at least one unmarked node, gets Ksort
        ' -1, and a marked node on such a face is then unmarked. For example, a marked node shared
        ' by a fully marked face and a face with an unmarked node is dropped.
        If KSelem(Ielem, Kdoor) = 0 Then
          If KindElem = 0 Then SurfaceSet(Ielem, Kdoor, KsurfPoint)
          For Icheck = 1 To IvisC
            Is_ = KsurfPoint(Icheck)
            Ksort(Is_) = -1
          Next Icheck
        End If
      Next Kdoor
    Next Ielem
    For Np = 1 To Npoint
      If KFLpoint(Np) = 1 And Ksort(Np) = -1 Then KFLpoint(Np) = 0
    Next Np
    '
    If KindFLSet = 1 AndAlso KindElem = 0 Then
      ' In mode 1 with KindElem 0, local positions 2, 4, 6, 8, 9 to 12 and 14, 16, 18, 20 are
      ' unmarked, which leaves positions 1, 3, 5, 7, 13, 15, 17 and 19 of each element as
      ' candidates.
      For Ielem = 1 To Nelem
        For Icheck = 2 To 8 Step 2
          Is_ = NNelem(Ielem, Icheck) : KFLpoint(Is_) = 0
        Next Icheck
        For Icheck = 9 To 12
          Is_ = NNelem(Ielem, Icheck) : KFLpoint(Is_) = 0
        Next Icheck
        For Icheck = 14 To 20 Step 2
          Is_ = NNelem(Ielem, Icheck) : KFLpoint(Is_) = 0
        Next Icheck
      Next Ielem
    End If
    '
    Dim Isw As Integer = Nskip
    ' Keeps one node in every Nskip+1 by node number, counted over all nodes rather than only
    ' marked ones. Isw starts at Nskip, so node 1 is kept. Nskip 2 keeps nodes 1, 4, 7 and so on;
    ' Nskip 0 or below keeps every node.
    For Np = 1 To Npoint
      Isw = Isw + 1 : If Isw > Nskip Then Isw = 0 : Continue For
      KFLpoint(Np) = 0
    Next Np
    '
    Nflow = 0
    ' Nflow becomes the count of surviving marks and sizes the start arrays below.
    For Np = 1 To Npoint
      If KFLpoint(Np) > 0 Then Nflow = Nflow + 1
    Next Np
    '
    ReDim KFcolor(Nflow), NPstart(Nflow)
    ReDim Xstart(Nflow), Ystart(Nflow), Zstart(Nflow)
    Icheck = 0
    For Np = 1 To Npoint
      If KFLpoint(Np) <= 0 Then Continue For
      Icheck = Icheck + 1
      ' Colours cycle 1 to 10 in start-point order: the 10th point gets 10, the 11th gets 1 and
      ' the 23rd gets 3.
      Isw = Icheck Mod 10
      If Isw = 0 Then Isw = 10
      KFcolor(Icheck) = Isw
      NPstart(Icheck) = Np
      Xstart(Icheck) = Xdata(Np)
      Ystart(Icheck) = Ydata(Np)
      Zstart(Icheck) = Zdata(Np)
    Next Np
  End Sub
  '--------------------------------------------------------------------------
  Private Sub SpecSet(ByRef ic As Integer)
    ' Copies the form's fields into shared settings and sets KdataChange to 1 whenever the title,
    ' count, structure file or results file differ from before. ic returns 1 when the user refuses
    ' the switch to automatic mode or a file cannot be opened. On refusal it exits before Nflowb
    ' is updated.
    Dim FstructB, FyB, Ftdmp2 As String
    Dim ifile, Kfile As Integer, Fn As String
    '
    FstructB = Title
    Title = TextBox1.Text
    If Not FstructB = Title Then KdataChange = 1
    If RadioButton1.Checked = True Then
      KindFLSet = 0
      ' In manual mode the count comes from TextBox2 with a minimum of 1. A count above Nflowb
      ' extends the arrays through ADatSet; a smaller count leaves them as they are.
      Nflow = CInt(Val(TextBox2.Text))
      If Nflow < 1 Then Nflow = 1
      If Not Nflowb = Nflow Then KdataChange = 1
      If Nflow > Nflowb Then ADatSet()
    Else
      If RadioButton2.Checked = True Then KindFLSet = 1 Else KindFLSet = 2
      ' Leaving manual mode while start points already exist needs the user's confirmation.
      If KindFLSetb = 0 And Nflowb > 0 Then
        Ftdmp2 = "流跡線数を自動設定に変更してよいですか？"
        If MsgBox(Ftdmp2, MsgBoxStyle.YesNo, "自動設定の確認") <> MsgBoxResult.Yes Then ic = 1 : Exit Sub
      End If
      Nskip = CInt(Val(TextBox5.Text))
    End If
    '
    FstructB = Fstruct : Fstruct = TextBox3.Text
    If Not FstructB = Fstruct Then KdataChange = 1
    FyB = Fy : Fy = TextBox4.Text
    If Not FyB = Fy Then KdataChange = 1
    '
    For ifile = 1 To 2
      If ifile = 1 Then Fn = Fstruct Else Fn = Fy
      '
      ic = 0
      Try
        ' Each file is only opened and closed to test that it can be opened.
        Kfile = FreeFile() : FileOpen(Kfile, Fn, OpenMode.Input) : FileClose(Kfile)
      Catch
        If ifile = 1 Then Ftdmp2 = "Flow3DLiq構造ファイルが間違っています！" _
            Else Ftdmp2 = "Flow3DLiq結果ファイルが間違っています！"
        MsgBox(Ftdmp2, MsgBoxStyle.OkOnly, "入力エラー") : ic = 1
      End Try
      '
      If ifile = 1 And ic > 0 Then Exit For
    Next ifile
    ' Recording the count here makes the next SpecSet call compare against it.
    Nflowb = Nflow
  End Sub
  '-----------------------------------------------------------------------------------
  Private Sub Button1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button1.Click
    '
    Dim Fstruct2 As String = ""
    Dim ic As Integer
    '  In the Set button clicked
    SpecSet(ic)
    If ic > 0 Then Exit Sub
    '
    Dim KOinp2 As Integer = 0
    ' A non-empty title from the form is put back after DfileInput2U, whatever that call leaves in
    ' Title.
    If Title <> "" Then KOinp2 = 1 : Fstruct2 = Title
    Try
      DfileInput2U(Fstruct)
    Catch ex As Exception
      KOinp2 = -1
    End Try
    ' A failed read clears KfileOK and keeps this form open.
    If KOinp2 < 0 Then KfileOK = 0 : MsgBox("構造データファイルを読み込めません！", MsgBoxStyle.OkOnly, "ファイルエラー") : Exit Sub
    If KOinp2 > 0 Then Title = Fstruct2
    ' Fm is cleared so Button3 builds a new save name from the structure file. A results file
    ' that cannot be read keeps this form open, with the start points as they were.
    Try
      If KindFLSet > 0 Then FLSetData() : Fm = "" : KdataChange = 1 : Nflowb = Nflow
    Catch ex As Exception
      MsgBox("Flow3DLiq結果ファイルが間違っています！", MsgBoxStyle.OkOnly, "入力エラー") : Exit Sub
    End Try
    '
    Dim FrmObj As New FL3LDat2() : FrmObj.Show()
    Me.Close()
  End Sub
  '--------------------------------------------------------------------------------------------------------------------------------
  Private Sub Button2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button2.Click
    'In the Stop Button clicked
    Me.Close()
  End Sub
  '---------------------------------------------------------------------------------------------------------------------------------
  Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
    '
    Dim Fy2 As String = ""
    Dim ic As Integer
    '  In the All File Save Clicked
    SpecSet(ic)
    If ic > 0 Then Exit Sub
    If MsgBox("ファイルへ保存しますか？", MsgBoxStyle.YesNo, "ファイル保存") <> MsgBoxResult.Yes Then Exit Sub
    ' A save name is built only when none exists, from FileName's result for the structure path
    ' plus L.dat.
    If Fm = "" And Fstruct <> "" Then FileName(Fstruct, Fy2) : Fm = Fy2 + "L.dat"
    InOut = 1
    Dim FrmObj2 As New AnalDat6() : FrmObj2.Show()
    Me.Close()
  End Sub
  ' --------------------------------------------------------------------------------------------
  Private Sub Button4_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button4.Click
    ' KfileOK is set only by the dialog's FileOk event, so a cancelled dialog leaves both text
    ' boxes as they were. Choosing a structure file also proposes a results file name with the
    ' .rep extension.
    Dim Fstruct2 As String = ""
    KfileOK = 0
    Fstruct = TextBox3.Text
    OpenFileDialog1.Filter = "すべてのファイル(*.*)|*.*|データファイル(*.dat)|*.dat"
    OpenFileDialog1.FilterIndex = 2
    OpenFileDialog1.FileName = Fstruct
    OpenFileDialog1.ShowDialog()
    If KfileOK > 0 Then
      Fstruct = OpenFileDialog1.FileName : TextBox3.Text = Fstruct
      If Fstruct <> "" Then FileName(Fstruct, Fstruct2) : TextBox4.Text = Fstruct2 + ".rep"
    End If
  End Sub
  '---------------------------------------------------------------------------------------------
  Private Sub Button5_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button5.Click
    ' Follows the same pattern as Button4, for the results file alone.
    Fy = TextBox4.Text : KfileOK = 0
    OpenFileDialog1.Filter = "すべてのファイル(*.*)|*.*|データファイル(*.rep)|*.rep"
    OpenFileDialog1.FilterIndex = 2
    OpenFileDialog1.FileName = Fy
    OpenFileDialog1.ShowDialog()
    If KfileOK > 0 Then Fy = OpenFileDialog1.FileName : TextBox4.Text = Fy
  End Sub
  '-----------------------------------------------------------------------------------------
  Private Sub FL3LDat1_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
    '
    'In Form Load
    '   (Ver.020216)
    '
    Dim Ftext As String = ""
    ' The count and mode on entry are kept in Nflowb and KindFLSetb for SpecSet, and any existing
    ' start points force manual mode.
    Nflowb = Nflow : KindFLSetb = KindFLSet : If Nflow > 0 Then KindFLSet = 0
    TextBox1.Text = Title
    TextBox2.Text = LTrim(Str(Nflow))
    TextBox3.Text = Fstruct : TextBox4.Text = Fy : TextBox5.Text = Str(Nskip)
    ' When a structure file is set but no results file is, the results name is derived from the
    ' structure file with a .rep extension.
    If Fstruct <> "" And Fy = "" Then
      FileName(Fstruct, Ftext) : Fy = Ftext + ".rep" : TextBox4.Text = Fy
    End If
    Select Case KindFLSet
      Case 0 : RadioButton1.Checked = True
      Case 1 : RadioButton2.Checked = True
      Case 2 : RadioButton3.Checked = True
    End Select
  End Sub
  ''' <summary>
  ''' Tells Button4 and Button5 that a file was actually chosen.
  ''' </summary>
  Private Sub OpenFileDialog1_FileOk(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles OpenFileDialog1.FileOk
    KfileOK = 1
  End Sub
End Class
