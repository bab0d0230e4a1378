' Hosts the pages of a copybook in the CtrlBox panel and registers each page under a name such as
' "P3" so later calls can find it. Pages are added with AddObj or AddGp, reshaped through the
' Modi* methods, then printed through a preview window or saved as images. Progress goes out as
' status strings on ReAction. A background loop started on Loaded turns the shared IsEveing flag
' into "ShowLoading" and "HideLoading" messages every 100 ms. On load a check also runs on its own
' thread, and its collected results are posted to a server.
Imports System.Drawing.Printing
Imports System.Threading.Tasks
Imports MoluControls
Imports System.Threading
Imports System.Windows
Imports System.Windows.Controls
Imports RalnoLio
Imports System.Drawing.Imaging
Imports System.Windows.Markup
Imports CyvoTo
Imports System.Windows.Media
Imports System.Printing
Imports System.Windows.Threading
Imports System.Windows.Documents
Imports System.Windows.Xps

''' <summary>
''' ScrollBox.xaml 的交互逻辑
''' </summary>
Public Class ScrollBox
    Inherits UserControl
    Implements IComponentConnector

    ''' <summary>
    ''' Status strings raised here are "Addok", "ModiOk", "ReFontOk", "ShowLoading" and
    ''' "HideLoading"; the last two come from the background thread in Tout.
    ''' </summary>
    Public Event ReAction(ByVal Act As String)
    Public Event ReImgSc(ByVal img As System.Windows.Media.ImageSource)
    ''' <summary>
    ''' Prefix joined with a page number to form the registered names used by AddObj, AddGp,
    ''' ReMoveGp and ReMoveMore.
    ''' </summary>
    Private ChildrenType As String = "P"
    ''' <summary>
    ''' Page count reported by pCount; AddGp sets it to the number it was given, and the 13-argument
    ''' ModiAllPage copies it from the pages.
    ''' </summary>
    Private _pCount As Integer = 0
    Private TimerOut As Integer = 1000
    Public ReadOnly Property pCount As Integer
        Get
            Return _pCount
        End Get
    End Property
    ''' <summary>
    ''' Always removes the entry at index 0, since each removal shifts the rest down. The loop bound
    ''' is read once, so it makes as many passes as ObjArr held at the start, and a failure on one
    ''' pass is swallowed.
    ''' </summary>
    Public Sub Remove_All()
        Try
            For i = 0 To ObjArr.Count - 1
                Try
                    CtrlBox.Children.Remove(ObjArr(0).Obj)
                    CtrlBox.UnregisterName(ObjArr(0).Id)
                    ObjArr.RemoveAt(0)
                Catch ex2 As Exception
                End Try
            Next

        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Keeps the first n entries of ObjArr because each pass removes whatever now sits at index n.
    ''' With five entries and n = 2 the loop runs for i = 2 to 4 and removes the original entries 2,
    ''' 3 and 4.
    ''' </summary>
    Public Sub Remove_MoreThan(ByVal n As Integer)
        Try
            For i = n To ObjArr.Count - 1
                Try
                    CtrlBox.Children.Remove(ObjArr(n).Obj)
                    CtrlBox.UnregisterName(ObjArr(n).Id)
                    ObjArr.RemoveAt(n)
                Catch ex2 As Exception
                End Try
            Next

        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Registering the name lets FindName return the control later; RegisterName throws on a name
    ''' already in use.
    ''' </summary>
    Public Sub Button_Add_Click(obj As Control, Id As String)
        CtrlBox.Children.Add(obj)
        CtrlBox.RegisterName(Id, obj)
        RaiseEvent ReAction("Addok")

    End Sub

    ''' <summary>
    ''' Registers o as ChildrenType plus i, for example "P3", with a zero-based Pindex of 2. A name
    ''' that already resolves to a MyPanel is left alone and o is not added; errors only go to the
    ''' trace.
    ''' </summary>
    Public Sub AddObj(o As MyPanel, i As Integer)
        Try
            Dim Tname = ChildrenType & CStr(i)
            Dim f = CtrlBox.FindName(Tname)
            If Not TypeOf f Is MyPanel Then
                o.Pindex = i - 1
                CtrlBox.Children.Add(o)
                CtrlBox.RegisterName(Tname, o)
            End If
        Catch ex As Exception
            Trace.WriteLine(ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Uses the same naming as AddObj but for GridPanel, storing i - 1 in Pnum and hooking ReEve so
    ''' the page's busy state reaches the loading indicator. _pCount becomes i and "ModiOk" is
    ''' raised even when the name already existed.
    ''' </summary>
    Public Sub AddGp(o As GridPanel, i As Integer)
        Try
            Dim Tname = ChildrenType & CStr(i)
            Dim f = CtrlBox.FindName(Tname)
            If Not TypeOf f Is GridPanel Then
                o.Pnum = i - 1
                AddHandler o.ReEve, AddressOf o_ReEve
                CtrlBox.Children.Add(o)
                CtrlBox.RegisterName(Tname, o)
            End If
            _pCount = i
            RaiseEvent ReAction("ModiOk")
        Catch ex As Exception
            Trace.WriteLine(ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Sets the shared busy flag that Tout polls.
    ''' </summary>
    Private Sub o_ReEve(b As Boolean)
        IsEveing = b
    End Sub

    ''' <summary>
    ''' Tries names from ChildrenType plus id up to ChildrenType plus the child count read at loop
    ''' start. With id = 3 and five children it checks "P3" to "P5"; names that are not found or not
    ''' a GridPanel are skipped.
    ''' </summary>
    Public Sub ReMoveGp(id As Integer)
        Try
            For i = id To CtrlBox.Children.Count
                Dim Tname = ChildrenType & CStr(i)
                Dim f = TryCast(CtrlBox.FindName(Tname), GridPanel)
                If f IsNot Nothing Then
                    CtrlBox.Children.Remove(f)
                    CtrlBox.UnregisterName(Tname)

                End If
            Next
        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' Takes the first character of Id as the name prefix.
    ''' </summary>
    Private Sub GetCtype(Id As String)
        ChildrenType = Left(Id, 1)
    End Sub
    ''' <summary>
    ''' Removes any Control registered under Id and drops the name; elements of other kinds stay in
    ''' place.
    ''' </summary>
    Public Sub Button_Remove_Click(Id As String)
        Dim obj = CtrlBox.FindName(Id) 'to find the Button
        If TypeOf (obj) Is Control Then
            Dim ctl = TryCast(obj, Control)
            If ctl IsNot Nothing Then
                CtrlBox.Children.Remove(ctl)
                CtrlBox.UnregisterName(Id)
            End If

        End If
    End Sub

    ''' <summary>
    ''' Performs the same sweep as ReMoveGp, but for MyPanel pages.
    ''' </summary>
    Public Sub ReMoveMore(id As Integer)
        Try
            For i = id To CtrlBox.Children.Count
                Dim Tname = ChildrenType & CStr(i)
                Dim f = TryCast(CtrlBox.FindName(Tname), MyPanel)
                If f IsNot Nothing Then
                    CtrlBox.Children.Remove(f)
                    CtrlBox.UnregisterName(Tname)

                End If
            Next
        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' Applies fixed cell and writing-area sizes of 50 and 49, plus the orientation, to one MyPanel
    ''' found by name; errors appear in a message box.
    ''' </summary>
    Public Sub ModiPage(ByVal id As String, fx As Boolean, ByVal str As List(Of String))
        Try
            Dim findc As MyPanel = TryCast(CtrlBox.FindName(id), MyPanel)
            If findc IsNot Nothing Then
                findc.sWidth = 50
                findc.sHeight = 50
                findc.WWidth = 49
                findc.HHeight = 49
                findc.Fangxiang = fx
            End If
        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try

    End Sub
    ''' <summary>
    ''' Each child is cast to MyPanel during enumeration, so a child of another type ends the loop
    ''' in the catch with a message box.
    ''' </summary>
    Public Sub ModiAllPage(ps As System.Drawing.SizeF, ss As System.Drawing.SizeF, ws As System.Drawing.SizeF, _XYN As XYN, fx As Boolean, f As FontFamily, str As String, fs As Double, dg As Integer)
        Try
            For Each child As MyPanel In CtrlBox.Children
                If child IsNot Nothing Then
                    child.PWidth = ps.Width
                    child.PHeight = ps.Height

                    ' Width is at least PWidth + 100, and a page already wider than that takes
                    ' CtrlBox's width instead. With PWidth 800, a width of 500 becomes 900 and a
                    ' width of 1000 becomes CtrlBox.Width; Height is simply raised to at least
                    ' PHeight + 100.
                    Dim cw = IIf(child.Width > child.PWidth + 100, child.Width, child.PWidth + 100)
                    child.Width = IIf(cw > child.PWidth + 100, CtrlBox.Width, cw) '初始化页面
                    child.Height = IIf(child.Height > child.PHeight + 100, child.Height, child.PHeight + 100)
                    child.sHeight = ss.Height
                    child.sWidth = ss.Width
                    child.WWidth = ws.Width
                    child.HHeight = ws.Height
                    child.Fangxiang = fx

                    child.NowFontFamily = f
                    child.MyFontSize = fs
                    child.Dige = dg
                    ' Splits the text into one-character strings to feed DataSource.
                    Dim mystr As New List(Of String)
                    For i = 1 To Len(str)
                        Dim s1 = Mid(str, i, 1)

                        mystr.Add(s1)
                    Next
                    ' Pindex follows the page's position in CtrlBox rather than its registered
                    ' number.
                    child.Pindex = CtrlBox.Children.IndexOf(child)
                    child.DataSource = mystr
                    child.XyNum = _XYN
                End If
            Next
        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try

    End Sub
    ''' <summary>
    ''' Gives every GridPanel the same text and the style label from GetZitiName.
    ''' </summary>
    Public Sub ModiStr(s As String, k As Boolean, b As Integer, z As Integer)
        For Each e As GridPanel In CtrlBox.Children
            If e IsNot Nothing Then
                e.Text = s
                e.SetLab = GetZitiName(b, z)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Converts the drawing Size to a WPF Size and pushes it, with the grid counts, to every
    ''' GridPanel.
    ''' </summary>
    Public Sub ModiPage(ByVal PageS As System.Drawing.Size, XyNum As XYN)
        For Each e As GridPanel In CtrlBox.Children
            If e IsNot Nothing Then
                e.XyNum = XyNum
                e.Psize = New Windows.Size(PageS.Width, PageS.Height)
            End If
        Next
    End Sub
    Public Sub ModiFont(ByVal PageS As System.Drawing.Size, XyNum As XYN, f As FontFamily, SingleS As System.Drawing.Size, ByVal size As Double, wy As Thickness, b As Integer, z As Integer)
        For Each e As GridPanel In CtrlBox.Children
            If e IsNot Nothing Then
                e.XyNum = XyNum
                e.Psize = New Windows.Size(PageS.Width, PageS.Height)
                e.FontF = f
                e.Fsize = size
                e.Weiyi = wy
                e.Csize = New Windows.Size(SingleS.Width, SingleS.Height)
                e.SetLab = GetZitiName(b, z)
                ' A DoEvents helper is pumped after each page and its ReEv feeds the busy flag, so
                ' the loading indicator can show while pages redraw; "ReFontOk" is raised once,
                ' after the last page.
                Dim di As New DoEvents
                AddHandler di.ReEv, AddressOf DoE_ReEv
                di.DoEvents()
            End If
        Next
        RaiseEvent ReAction("ReFontOk")
    End Sub

    ''' <summary>
    ''' Fills the same role as o_ReEve for the DoEvents helpers created in ModiFont.
    ''' </summary>
    Private Sub DoE_ReEv(b As Boolean)
        IsEveing = b
    End Sub

    Public Sub ModiMige(d As Integer, XyNum As XYN, SingleS As System.Drawing.Size)
        For Each e As GridPanel In CtrlBox.Children
            If e IsNot Nothing Then
                e.Dige = d
                e.Csize = New Windows.Size(SingleS.Width, SingleS.Height)
                e.XyNum = XyNum
            End If
        Next
    End Sub
    Public Sub ModiShuxie(s As Boolean)
        For Each e As GridPanel In CtrlBox.Children
            If e IsNot Nothing Then
                e.ShuXie = s
                Trace.WriteLine("shuxie=" & s)
            End If
        Next
    End Sub
    ''' <summary>
    ''' Besides setting Kongxin, this hooks each page's ReEve to o_ReEve so its busy state reaches
    ''' Tout.
    ''' </summary>
    Public Sub ModiXin(b As Boolean)
        For Each e As GridPanel In CtrlBox.Children
            If e IsNot Nothing Then
                e.Kongxin = b
                AddHandler e.ReEve, AddressOf o_ReEve
            End If
        Next
    End Sub
    ''' <summary>
    ''' The value reaches each page unchanged, unlike ModiDige, which divides by 100.
    ''' </summary>
    Public Sub ModiDigeOp(v As Integer)
        For Each e As GridPanel In CtrlBox.Children
            If e IsNot Nothing Then
                e.SetDigeOP(v)
            End If
        Next
    End Sub
    Public Sub ModiWenziOp(v As Integer)
        For Each e As GridPanel In CtrlBox.Children
            If e IsNot Nothing Then
                e.SetWenziOP(v)
            End If
        Next
    End Sub
    ''' <summary>
    ''' AsyncModi calls this overload; unlike the other ModiAllPage, it pads the text to whole pages
    ''' and also sets offset, hollow style and label.
    ''' </summary>
    Public Sub ModiAllPage(ps As System.Drawing.SizeF, ss As System.Drawing.SizeF, ws As System.Drawing.SizeF, _XYN As XYN, fx As Boolean, f As FontFamily, str As String, fs As Double, dg As P_Dige, w As Thickness, k As Boolean, b As Integer, z As Integer)
        Try
            ' A zero cell height changes no page, but "ModiOk" is still raised.
            If ss.Height = 0 Then Exit Try
            For Each child As MyPanel In CtrlBox.Children
                If child IsNot Nothing Then
                    child.PWidth = ps.Width
                    child.PHeight = ps.Height

                    Dim cw = IIf(child.Width > child.PWidth + 100, child.Width, child.PWidth + 100)
                    child.Width = IIf(cw > child.PWidth + 100, CtrlBox.Width, cw) '初始化页面
                    child.Height = IIf(child.Height > child.PHeight + 100, child.Height, child.PHeight + 100)
                    child.sWidth = ss.Width
                    child.sHeight = ss.Height

                    child.XyNum = _XYN
                    child.WWidth = ws.Width
                    child.HHeight = ws.Height
                    child.Fangxiang = fx

                    child.NowFontFamily = f
                    child.MyFontSize = fs
                    child.DigeN = dg

                    child.Weiyi = w
                    child.Kongxin = k

                    Dim mystr As New List(Of String)
                    ' Padding makes the text length a multiple of the cells per page before it is
                    ' split into characters.
                    Dim str1 As String = QStr(str, _XYN)
                    For i = 1 To Len(str1)
                        Dim s1 = Mid(str1, i, 1)
                        mystr.Add(s1)
                    Next
                    child.DataSource = mystr
                    child.SetLab = GetZitiName(b, z)
                    ' Each page overwrites _pCount, so the value left is the last page's pCount.
                    _pCount = child.pCount
                End If
            Next
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
        ' The event is raised after the try, so it also follows a caught error or the zero-height
        ' exit.
        RaiseEvent ReAction("ModiOk")
    End Sub

    ''' <summary>
    ''' b picks the first word and z appends the second, and values outside the listed cases fall
    ''' back to the case-0 text. Only case 1 of z appends its text without a leading space.
    ''' </summary>
    Private Function GetZitiName(b As Integer, z As Integer)
        Dim s = ""
        Select Case b
            Case 0
                s = "硬笔"
            Case 1
                s = "软笔"
            Case 2
                s = "毛笔"
            Case Else
                s = "硬笔"
        End Select
        Select Case z
            Case 0
                s &= " 楷书"
            Case 1
                s &= "行楷书"
            Case 2
                s &= " 行书"
            Case 3
                s &= " 隶书"
            Case Else
                s &= " 楷书"
        End Select
        Return s
    End Function

    ''' <summary>
    ''' Converts a percentage to a fraction for every MyPanel, so 40 becomes 0.4.
    ''' </summary>
    Public Sub ModiDige(v As Integer)
        Try
            For Each child As MyPanel In CtrlBox.Children
                If child IsNot Nothing Then
                    child.DigeOP = v / 100
                End If
            Next
        Catch ex As Exception
            Trace.WriteLine(ex.ToString)
        End Try

    End Sub
    Public Sub ModiWenzi(v As Integer)
        Try
            For Each child As MyPanel In CtrlBox.Children
                If child IsNot Nothing Then
                    child.WenziOP = v / 100
                End If
            Next
        Catch ex As Exception
            Trace.WriteLine(ex.ToString)
        End Try

    End Sub
    ''' <summary>
    ''' Pads str with spaces until its length is a multiple of Xnum * Ynum. With a 3 x 4 grid and 14
    ''' characters, ys is 2 and 10 spaces are added to reach 24; a length that is already a
    ''' multiple, including an empty string, gets no padding.
    ''' </summary>
    Private Function QStr(str As String, xynum As XYN)
        Dim cs = str
        Dim i = xynum.Xnum * xynum.Ynum
        Dim ys = Len(str) Mod i
        For j = 0 To CInt(IIf(ys = 0, 0, i - ys)) - 1
            cs &= " "
        Next
        Return cs
    End Function
    ''' <summary>
    ''' Updates the ImgLi registered under id with the new sources, or adds Obj under that id when
    ''' none exists.
    ''' </summary>
    Public Sub ModiImg(Obj As ImgLi, s As System.Drawing.Bitmap, l As System.Drawing.Bitmap, id As String)
        Dim img As ImgLi = TryCast(CtrlBox.FindName(id), ImgLi)
        If img IsNot Nothing Then
            img.MainSource = Obj.MainSource
            img.SmallPage = s
            img.BigPage = l
        Else
            Button_Add_Click(Obj, id)
        End If
        ' Rebuilds ImgList from every child's BigPage. A child that is not an ImgLi yields
        ' Nothing, the member access throws, and that child is skipped.
        ImgList.Clear()
        For i = 0 To CtrlBox.Children.Count - 1
            Try
                ImgList.Add(New BitMapLi(TryCast(CtrlBox.Children(i), ImgLi).BigPage, TryCast(CtrlBox.Children(i), ImgLi).BigPage))
            Catch ex As Exception

            End Try
        Next

    End Sub
    ''' <summary>
    ''' The image is registered under the fixed name "LarImg", so a second call while the first
    ''' image is still registered throws.
    ''' </summary>
    Public Sub Add_image(img As Controls.Image)
        CtrlBox.Children.Add(img)
        CtrlBox.RegisterName("LarImg", img)
    End Sub

    ''' <summary>
    ''' Signature for DoPrint, so the call can be queued on the dispatcher.
    ''' </summary>
    Private Delegate Sub DoPrintMethod(ByVal pdlg As PrintDialog, ByVal paginator As DocumentPaginator)
    ''' <summary>
    ''' An id of 0 or less collects a snapshot of every GridPanel, and any other id collects only
    ''' the page named "P" plus id. A missing page raises an exception that is shown in a message
    ''' box.
    ''' </summary>
    Public Sub PrintPanel(id As Integer, FX As Boolean)
        BtmLi.Clear()
        Try

            If id <= 0 Then
                For Each child As GridPanel In CtrlBox.Children
                    BtmLi.Add(child.SaveMem)
                Next
            Else
                Dim pp = TryCast(CtrlBox.FindName("P" & CStr(id)), GridPanel)
                BtmLi.Add(pp.SaveMem)
            End If
            Dim pdlg As New PrintDialog()

            If pdlg.ShowDialog() = True Then

                ' The size is read from the A4 entry of the printer chosen in the dialog, or is the
                ' standard A4 size when that printer lists none.
                Dim mediaSizes = pdlg.PrintQueue.GetPrintCapabilities().PageMediaSizeCapability
                Dim s4 = If(mediaSizes.FirstOrDefault(Function(x) x.PageMediaSizeName = PageMediaSizeName.ISOA4), ISOA4)
                Dim pms As PageMediaSize

                ' FX True swaps width and height, giving a landscape page.
                If FX = False Then
                    pms = New PageMediaSize(s4.Width.Value, s4.Height.Value)
                Else
                    pms = New PageMediaSize(s4.Height.Value, s4.Width.Value)
                End If

                ' The preview and the printed document are both built from the allpage.xaml
                ' template and the snapshots in BtmLi.
                Dim previewWindow As New PrintPreviewWindow("control/allpage.xaml", pms, BtmLi, New ImageRender())
                ' Load the document now. This allows for changes to the 
                ' document and its preview to be tweaked in code now.
                Dim doc As FlowDocument = previewWindow.LoadDocumentAndRender("control/allpage.xaml", BtmLi, New ImageRender())

                ' Finally, do the printing...
                Me.Dispatcher.BeginInvoke(New DoPrintMethod(AddressOf DoPrint), System.Windows.Threading.DispatcherPriority.ApplicationIdle, pdlg, CType(doc, IDocumentPaginatorSource).DocumentPaginator)

            End If
        Catch ex As Exception

            MsgBox(ex.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' Runs at ApplicationIdle from PrintPanel, after the dispatcher has finished its
    ''' higher-priority work.
    ''' </summary>
    Private Sub DoPrint(ByVal pdlg As PrintDialog, ByVal paginator As DocumentPaginator)
        pdlg.PrintTicket.PageBorderless = PageBorderless.Unknown
        pdlg.PrintDocument(paginator, "Order Document")
    End Sub
    ''' <summary>
    ''' An id of 0 or less saves every page into a new folder named by the current time, with files
    ''' numbered from 1 and a DoEvents pump between pages. Any other id saves one page into the base
    ''' folder, named by that time stamp.
    ''' </summary>
    Public Sub SavePanel(id As Integer)
        Try
            Dim nowtime = Format(Now, "yyyyMMddHHmmss")
            Dim fpath As String
            If id <= 0 Then

                Dim i As Integer = 1
                fpath = AppDomain.CurrentDomain.BaseDirectory & "\我的字帖\" & nowtime
                For Each child As GridPanel In CtrlBox.Children
                    child.SaveBtm(i, fpath)
                    i += 1
                    Dim d As New DoEvents
                    d.DoEvents()
                Next
            Else
                fpath = AppDomain.CurrentDomain.BaseDirectory & "\我的字帖"
                Dim f = TryCast(CtrlBox.FindName("P" & CStr(id)), GridPanel)
                f.SaveBtm(nowtime, fpath)
            End If
            ' Offers to open the folder; OK hands the path to FordOpen.
            If MsgBox("字帖已经保存图片路径到：" & fpath & "。" & _
        "是否打开路径查看？", MsgBoxStyle.OkCancel) = MsgBoxResult.Ok Then
                Dim sf As New FordOpen
                sf.SelectFile(fpath)
            End If
        Catch ex As Exception
            Trace.WriteLine(ex.ToString)
            MsgBox(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Starts the loading-indicator loop and the check thread once the control loads.
    ''' </summary>
    Private Sub ScrollBox_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        ToutTh()
        ModiCheck()

    End Sub

    ''' <summary>
    ''' 硬件核对
    ''' </summary>
    Private Sub ModiCheck()
        ' The check runs on a new thread, with file paths built from the application folder.
        Try
            Dim st As New CheckClass
            AddHandler st.ReCheck, AddressOf Check_ReCheck
            st.Check = AppDomain.CurrentDomain.BaseDirectory & CheckF
            st.Elite = MyElite
            st.File = AppDomain.CurrentDomain.BaseDirectory & MyCheck
            Dim thr1 As New Thread(AddressOf st.run)
            thr1.Start()
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Every message other than "CheckOver" is appended to CheckStr in square brackets. "CheckOver"
    ''' sends the collected string with Cid to Server on another thread, and the reply only goes to
    ''' the trace.
    ''' </summary>
    Private Sub Check_ReCheck(re As String)
        If re = "CheckOver" Then
            '开始提交
            Dim ps As New List(Of KeyValuePair(Of String, String))
            ps.Add(New KeyValuePair(Of String, String)("Action", "CheckFile"))
            ps.Add(New KeyValuePair(Of String, String)("Cid", Cid))
            ps.Add(New KeyValuePair(Of String, String)("File", CheckStr))
            Dim ht As New HttpPost(Server, ps)
            AddHandler ht.ReGet, AddressOf post_ReGet
            Dim th2 As New System.Threading.Thread(AddressOf ht.Send)
            th2.Start()
        Else
            CheckStr = CheckStr & "[" & re & "]"
        End If
    End Sub

    Private Sub post_ReGet(s As String)
        Trace.WriteLine(s)
    End Sub

    Private Sub ScrollBox_DataContextChanged(sender As Object, e As System.Windows.DependencyPropertyChangedEventArgs) Handles Me.DataContextChanged

    End Sub

    Private Sub ScrollBox_Initialized(sender As Object, e As EventArgs) Handles Me.Initialized
    End Sub

    ''' <summary>
    ''' Every layout pass sets TimerOut to 500, down from its starting value of 1000.
    ''' </summary>
    Private Sub ScrollBox_LayoutUpdated(sender As Object, e As EventArgs) Handles Me.LayoutUpdated
        TimerOut = 500
    End Sub
    ''' <summary>
    ''' The thread is a background thread, so the endless loop in Tout does not keep the process
    ''' alive.
    ''' </summary>
    Private Sub ToutTh()
        Try
            Dim thr As New Thread(AddressOf Tout)
            thr.IsBackground = True
            thr.Start()
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Returns to the caller at the Await. After 10 ms a thread-pool item posts the 13-argument
    ''' ModiAllPage to the application dispatcher at SystemIdle, so the rebuild runs on the UI
    ''' thread once pending work there is done.
    ''' </summary>
    Public Async Sub AsyncModi(ps As System.Drawing.SizeF, ss As System.Drawing.SizeF, ws As System.Drawing.SizeF, _XYN As XYN, fx As Boolean, f As FontFamily, str As String, fs As Double, dg As P_Dige,
    w As Thickness, k As Boolean, b As Integer, z As Integer)
        Await Task.Delay(10)
        ThreadPool.QueueUserWorkItem(Sub() Application.Current.Dispatcher.BeginInvoke(DispatcherPriority.SystemIdle, New Action(Sub() ModiAllPage(ps, ss, ws, _XYN, fx, f, str, fs, dg, w, k, b, z))))
    End Sub
    ''' <summary>
    ''' Every 100 ms a set flag is cleared and "ShowLoading" is raised; otherwise "HideLoading" is
    ''' raised. Both events are raised on this background thread, not the UI thread.
    ''' </summary>
    Private Sub Tout()
        While (True)
            If IsEveing = True Then
                IsEveing = False
                RaiseEvent ReAction("ShowLoading")
            Else
                RaiseEvent ReAction("HideLoading")
            End If
            Thread.Sleep(100)
        End While
    End Sub
End Class
