' Lays out the text from TxtCon as practice sheets of grid cells inside PageLi, and rebuilds or
' restyles those pages whenever a setting changes. On load, the font table is read from encrypted
' JSON, a font is chosen, the Slp watcher thread starts, the first pages are built, the ini notice
' flag is read and a version check is posted. Each selection handler stores its index in a field
' (Pid, FId, Tool, Ziti, DigeType, SxF) and queues a SystemIdle dispatcher call that hands those
' fields to GetPage and a PageLi.Modi* method. Spaces appear as □ in the text box but as real
' spaces in str. PageLi reports back through ReAction.
Imports System.IO
Imports System.Threading
Imports Newtonsoft.Json
Imports System.Windows.Threading
Imports RalnoLio
Imports CyvoTo
Imports MoluControls
Imports System.Windows.Xps.Packaging
Imports System.Printing
Imports System.Windows.Markup
Imports System.Text.RegularExpressions
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input
Imports System.Windows.Media
Imports System.Collections.ObjectModel
Imports System.ComponentModel

Partial Public Class Window3
    Inherits WindowBase
    ''' <summary>
    ''' These delegates let Dispatcher.Invoke run a handler on the UI thread when the event arrives
    ''' from another thread, such as Slp's thread or PageLi's ReAction.
    ''' </summary>
    Delegate Sub WaitHandler(s As Boolean)
    Delegate Sub PageHandler()
    Delegate Sub ComboBoxHandler()
    Delegate Sub InputHandler()
    ''' <summary>
    ''' Seeds TxtCon at load; afterwards TextChanged keeps it equal to TxtCon's text with □ turned
    ''' back into spaces, and Len(str) drives the page count.
    ''' </summary>
    Dim str As String = "致用户：            感谢使用本软件，若您在使用过程中发现有不足或需改进，可微信于我。若您觉得本软件还不错，请帮助我推广和宣传。本人深表感谢               青山居士敬上"
    Dim SourStr As New List(Of String)
    Dim pagesize As PageMediaSize = ISOA4
    Dim psize As PageMediaSize = New PageMediaSize(pagesize.Width, pagesize.Height)
    Dim Flist As New List(Of FontFamily)
    Dim xYnum As New XYN(12, 17)
    Dim preSize As New System.Drawing.SizeF(60, 60)
    Dim fSize As Double = 50 '转换成字体大小
    ''' <summary>
    ''' Tool and Ziti together pick the font entry: FontLibTmp.Find matches x.Tool = Tool And
    ''' x.Shuti = Ziti.
    ''' </summary>
    Dim Tool As Integer = 1
    Dim Ziti As Integer = 2
    Dim nowF As FontFamily

    Dim DigeType As Integer = 3
    ''' <summary>
    ''' GridPanel.Kongxin and ModiXin receive Not shixin, so False means hollow characters.
    ''' </summary>
    Dim shixin As Boolean = True
    Dim SxFx As Boolean = False
    Dim Ptmp As Integer = 0
    Dim RwIni As New Profile(IniPath)
    Dim bgMeet As BackgroundWorker
    ''' <summary>
    ''' Pid, FId and SxF are passed to GetPage together with Tool and DigeType every time a page
    ''' layout is computed.
    ''' </summary>
    Dim Pid As Integer = 0 '页
    Dim FId As Integer = 0 '方向
    Dim SxF As Integer = 0 '竖写方向
    Dim ConClick As Boolean = False
    ''' <summary>
    ''' Slp.Run executes on its own thread (see SlpFn); text edits set Slp.ConSleep, and the rebuild
    ''' happens only when Slp raises ReSleep(True).
    ''' </summary>
    Dim Slp As New Sleep()
    Private Sub Window3_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        ' The handler is attached before Getini so that the ReIni answer to the ShowMSG read is
        ' received.
        AddHandler RwIni.ReIni, AddressOf RwIni_ReIni
        TxtCon.Text = str '默认字
        GetJsonFont()

        ' Relies on GetJsonFont having just filled FontLibTmp; the first entry's first family is
        ' the starting font.
        nowF = Fonts.GetFontFamilies(FontLibTmp(0).Path)(0) '得到当前字体
        str = TxtCon.Text '默认字
        SlpFn()
        LoadPage()
        Getini()

        VerSion()
    End Sub
    ''' <summary>
    ''' Posts Action=Version to Server on a new thread so the window does not wait for the reply;
    ''' post_ReGet handles the answer.
    ''' </summary>
    Private Sub VerSion()
        Dim l As New List(Of KeyValuePair(Of String, String))
        l.Add(New KeyValuePair(Of String, String)("Action", "Version"))
        Dim MyPost As New HttpPost(Server, l)
        AddHandler MyPost.ReGet, AddressOf post_ReGet
        Dim MyThread As New Thread(AddressOf MyPost.Send)
        MyThread.Start()
    End Sub
    Private Sub post_ReGet(s As String)
        Try
            ' When the reply is a number above MyVer, Upexe is launched and the process ends; a
            ' reply that CInt cannot convert throws and is ignored.
            If CInt(s) > MyVer Then
                Process.Start(AppDomain.CurrentDomain.BaseDirectory & Upexe)
                End
            End If
        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' Decrypts the font table using the MD5 of the CheckF file as key, then deserializes it into a
    ''' list of Ziti and rewrites every Path so a fixed absolute folder prefix becomes the
    ''' application's base directory; any failure is shown in a message box.
    ''' </summary>
    Private Sub GetJsonFont()
        Try
            Dim Json As String = New MyJson With {.Key = GetFileMd5Code(AppDomain.CurrentDomain.BaseDirectory & "\" & CheckF), .Obj = FontLib, .Path = AppDomain.CurrentDomain.BaseDirectory & "\" & FontMdb}.ReadJsonD()
            FontLibTmp = JsonConvert.DeserializeObject(Of List(Of Ziti))(Json)
            For i = 0 To FontLibTmp.Count - 1
                FontLibTmp(i).Path = FontLibTmp(i).Path.Replace("D:\VS2017\WPF\ZiTie\ZiTie\bin\Release\", AppDomain.CurrentDomain.BaseDirectory)
            Next
        Catch e As Exception
            MsgBox(e.Message)
        End Try

    End Sub
    Private Sub LoadPage()
        Try

            RePage()

        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try

    End Sub
    ''' <summary>
    ''' Builds n GridPanel pages from the current fields, taking grid counts and page size from p
    ''' but the cell size from a fresh GetPage call, then calls ReMoveGp with the first index past
    ''' the new pages.
    ''' </summary>
    Private Sub NewLoadPage(n As Integer, p As PaperS)
        Dim z As Ziti = FontLibTmp.Find(Function(x) x.Tool = Tool And x.Shuti = Ziti)
        Dim np As PaperS = GetPage(Pid, FId, Tool, DigeType, SxF)

        For j = 1 To n
            Dim p_new As New GridPanel() '创建一个新窗口对象
            p_new.Dige = DigeType
            p_new.ShuXie = SxFx
            p_new.Kongxin = Not shixin
            p_new.XyNum = p.Num '赋值新窗口的x属性
            p_new.Width = p.WH.Width '赋值新窗口的宽度
            p_new.Height = p.WH.Height '赋值新窗口的高度
            p_new.Text = str
            p_new.FontF = nowF
            p_new.Fsize = z.Size
            p_new.Csize = New Size(np.SWH.Width, np.SWH.Height)
            p_new.SetDigeOP(BgOp.Value)
            p_new.SetWenziOP(TxOp.Value)
            ' Pages are added with 1-based positions j; DoEvents after each one keeps the window
            ' responsive while many pages are built, and DoE_ReEv mirrors its state into IsEveing.
            Me.PageLi.AddGp(p_new, j) '添加新窗口
            Dim d As New DoEvents
            AddHandler d.ReEv, AddressOf DoE_ReEv
            d.DoEvents()

        Next
        Me.PageLi.ReMoveGp(n + 1)

    End Sub
    Private Sub DoE_ReEv(b As Boolean)
        IsEveing = b
    End Sub
    Private Sub page_ReAction(s As String)
        RePage()
    End Sub
    Private Sub Page_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        Pid = Page.SelectedIndex
        RePage()
    End Sub

    Private Sub Fangxiang_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        ' Only index 0 (landscape) swaps width and height into psize; other indexes leave psize
        ' unchanged.
        Select Case Fangxiang.SelectedIndex
            Case 0 '横屏 长宽反
                psize = New PageMediaSize(pagesize.Height, pagesize.Width)

        End Select
        FId = Fangxiang.SelectedIndex
        RePage()
    End Sub

    Private Sub Tools_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        Tool = Tools.SelectedIndex
        ReFont()

    End Sub

    Private Sub Dige_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        DigeType = Dige.SelectedIndex

        ' Queuing through the thread pool and then BeginInvoke at SystemIdle defers ReDige until
        ' the dispatcher has no higher-priority work, so the selection change finishes first.
        ThreadPool.QueueUserWorkItem(Sub()
                                         Application.Current.Dispatcher.BeginInvoke(
                   DispatcherPriority.SystemIdle,
                   New Action(Sub() ReDige()))

                                     End Sub)
    End Sub
    Private Sub Shuxie_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        ' SxFx is False only for index 1: index 0 gives -1 <> 0 = True, index 1 gives False, index
        ' 2 gives True.
        SxFx = (Shuxie.SelectedIndex - 1 <> 0)
        SxF = Shuxie.SelectedIndex
        ThreadPool.QueueUserWorkItem(Sub()
                                         Application.Current.Dispatcher.BeginInvoke(
                   DispatcherPriority.SystemIdle,
                   New Action(Sub() ReShuxie()))

                                     End Sub)
    End Sub

    Private Sub Zitie_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        ' Index 1 selects hollow characters; every other index selects solid.
        If Zitie.SelectedIndex = 1 Then
            shixin = False

        Else
            shixin = True

        End If
        ThreadPool.QueueUserWorkItem(Sub()
                                         Application.Current.Dispatcher.BeginInvoke(
                   DispatcherPriority.SystemIdle,
                   New Action(Sub() ReXin()))

                                     End Sub)
    End Sub
    Private Sub ReXin()
        PageLi.ModiXin(Not shixin)
    End Sub
    Private Sub LoadTxt_Click(sender As Object, e As RoutedEventArgs)
        Dim da As New Ford()

        Dim p As String = da.GetAs()
        Dim tr As New Text()
        Dim s As String = tr.GetTxt(p)

        ' Each whitespace character, including line breaks, becomes □ so that TextChanged later
        ' maps it to a space that fills one cell; "a b\r\n" becomes "a□b□□", five cells.
        Dim r As New Regex("\s")
        s = r.Replace(s, "□")
        TxtCon.Text = TxtCon.Text & s
    End Sub
    ''' <summary>
    ''' Opacity is applied again when the mouse is released, in addition to the deferred update in
    ''' BgOp_ValueChanged.
    ''' </summary>
    Private Sub BgOp_PreviewMouseLeftButtonUp(sender As Object, e As MouseButtonEventArgs)
        PageLi.ModiDige(BgOp.Value)
    End Sub

    Private Sub TxOp_PreviewMouseLeftButtonUp(sender As Object, e As MouseButtonEventArgs)
        PageLi.ModiWenzi(TxOp.Value)
    End Sub


    Private Sub MoveControl_ReOr(o As String)

    End Sub

    Private Sub MButton_Click(sender As Object, e As RoutedEventArgs)

        Dim id As Integer = PrintPn.SelectedIndex
        ' The second argument is True for every orientation index except 0.
        PageLi.PrintPanel(id, FId <> 0)
    End Sub
    Private Sub PrintView_Click(sender As Object, e As RoutedEventArgs)
        Dim id As Integer = PrintPn.SelectedIndex
        PageLi.SavePanel(id)
    End Sub
    Private Sub SlpFn()
        Dim SlpT As New Thread(AddressOf Slp.Run)
        ' The handler is attached before the thread starts so no ReSleep raised by Run is missed.
        AddHandler Slp.ReSleep, AddressOf Slp_ReSleep
        SlpT.Start()
    End Sub
    Private Sub TxtCon_TextChanged(sender As Object, e As TextChangedEventArgs)
        Try

            str = TxtCon.Text.Replace("□", " ") '这里源文本用的是□，但是实际使用的是空格字，因为空格位置，可以针对修改而不破坏格式（在PanelGrid中处理空格）
            ' Instead of rebuilding pages on every keystroke, this only flags Slp; the rebuild
            ' arrives later through Slp_ReSleep.
            Slp.ConSleep = True
            Dim d As New DoEvents
            AddHandler d.ReEv, AddressOf DoE_ReEv
            d.DoEvents()
        Catch ex As Exception
            System.Diagnostics.Trace.WriteLine(ex.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' Raised on Slp's thread, so Dispatcher.Invoke runs NewPage synchronously on the UI thread; a
    ''' False signal does nothing.
    ''' </summary>
    Private Sub Slp_ReSleep(b As Boolean)
        If b Then
            Dim h As New InputHandler(AddressOf NewPage)
            Dispatcher.Invoke(h)
        End If
    End Sub

    Private Sub TxOp_ValueChanged(sender As Object, e As RoutedPropertyChangedEventArgs(Of Double))
        TxOp.Tag = TxOp.Value.ToString '这个是用来绑定用的值类型
        ThreadPool.QueueUserWorkItem(Sub()
                                         Application.Current.Dispatcher.BeginInvoke(
                   DispatcherPriority.SystemIdle,
                   New Action(Sub() SeWenziOp()))

                                     End Sub)
    End Sub
    Private Sub SeWenziOp()
        PageLi.ModiWenziOp(TxOp.Value)
    End Sub

    Private Sub Slider_ValueChanged(sender As Object, e As RoutedPropertyChangedEventArgs(Of Double))

    End Sub

    ''' <summary>
    ''' Reloads the current font, computes the layout, and creates enough pages to hold str; any
    ''' exception is only traced.
    ''' </summary>
    Private Sub RePage()
        Try

            Dim z As Ziti = FontLibTmp.Find(Function(x) x.Tool = Tool And x.Shuti = Ziti)
            nowF = Fonts.GetFontFamilies(z.Path)(0) '得到当前字体
            Dim NewP As PaperS = GetPage(Pid, FId, Tool, DigeType, SxF)
            ' Stops before any page work when GetPage reports a zero cell height or width.
            If NewP.SWH.Height = 0 Then Exit Sub
            If NewP.SWH.Width = 0 Then Exit Sub
            System.Diagnostics.Trace.WriteLine("NewP.SWH.Height==" & NewP.SWH.Height)
            ' Cells per page are Xnum * Ynum; with 12 × 17 = 204 cells, 450 characters give
            ' Ceiling(2.2) = 3 pages, and an empty str gives 0 pages.
            Dim PageN As Integer = Math.Ceiling(Len(str) / (NewP.Num.Xnum * NewP.Num.Ynum))
            NewLoadPage(PageN, NewP)
            PageLi.ModiPage(NewP.WH.ToSize(), NewP.Num)
        Catch ex As Exception
            Trace.WriteLine(ex.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' The Wait overlay is shown before RePageStr is deferred, so it is visible while pages
    ''' rebuild; hiding it is left to PageLi's HideLoading action.
    ''' </summary>
    Private Sub NewPage()
        IsEveing = True
        Wait.Visibility = Windows.Visibility.Visible
        ThreadPool.QueueUserWorkItem(Sub()
                                         Application.Current.Dispatcher.BeginInvoke(
                   DispatcherPriority.SystemIdle,
                   New Action(Sub() RePageStr()))

                                     End Sub)
    End Sub

    ''' <summary>
    ''' Unlike RePage, this keeps the current nowF, has no zero-size check, and finishes by pushing
    ''' the new text and style into the pages through ModiStr.
    ''' </summary>
    Private Sub RePageStr()

        Dim NewP As PaperS = GetPage(Pid, FId, Tool, DigeType, SxF)

        Dim PageN As Integer = Math.Ceiling(Len(str) / (NewP.Num.Xnum * NewP.Num.Ynum))
        Dim d As New DoEvents()
        d.DoEvents()
        NewLoadPage(PageN, NewP)
        PageLi.ModiStr(str, Not shixin, Tool, Ziti)

    End Sub

    Private Sub Shuti_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        Ziti = Shuti.SelectedIndex
        ReFont()
    End Sub
    Private Sub ReFont()
        ThreadPool.QueueUserWorkItem(Sub()
                                         Application.Current.Dispatcher.BeginInvoke(
                  DispatcherPriority.SystemIdle,
                  New Action(Sub() RePageFont()))
                                     End Sub)
    End Sub
    ''' <summary>
    ''' Any exception, including no matching font entry, ends the method without changing the pages.
    ''' </summary>
    Private Sub RePageFont()
        Try


            Dim z As Ziti = FontLibTmp.Find(Function(x) x.Tool = Tool And x.Shuti = Ziti)
            Trace.WriteLine(z.Path)
            nowF = Fonts.GetFontFamilies(z.Path)(0) '得到当前字体
            '如果出问题，原因是这个字体被另一个程序加载了，这个时候需要加载副本
            Dim NewP As PaperS = GetPage(Pid, FId, Tool, DigeType, SxF)
            Dim d As New DoEvents()
            d.DoEvents()
            ' The font's Point gives the left and top margin of each character inside its cell.
            PageLi.ModiFont(NewP.WH.ToSize(), NewP.Num, nowF, NewP.SWH.ToSize(), z.Size, New Thickness(z.Point.X, z.Point.Y, 0, 0), Tool, Ziti)
        Catch ex As Exception
            Exit Sub

        End Try

    End Sub
    Private Sub ReDige()
        Dim NewP As PaperS = GetPage(Pid, FId, Tool, DigeType, SxF)
        Dim d As New DoEvents()
        d.DoEvents()
        PageLi.ModiMige(DigeType, NewP.Num, NewP.SWH.ToSize())


    End Sub
    Private Sub ReShuxie()
        PageLi.ModiShuxie(SxFx)
    End Sub
    ''' <summary>
    ''' The answer comes back asynchronously through RwIni_ReIni with the key "Base_ShowMSG".
    ''' </summary>
    Private Sub Getini()
        Trace.WriteLine(Now())
        RwIni.isection = "Base"
        RwIni.iKey = "ShowMSG"
        RwIni.ReadIni()
    End Sub
    Private Sub RwIni_ReIni(A As String, S As String)
        Trace.WriteLine(S)
        Select Case A
            Case "Base_ShowMSG"
                ' Any stored value other than "True" shows the notice; declining ends the process,
                ' and accepting stores True so the notice is skipped on later runs.
                Select Case S
                    Case "True"
                    Case Else
                        If Not MessageBoxY.OneRun("本程序所提供的字体素材均来自于网络，并且通过正规途径下载。本程序只拥有程序本身的版权，不拥有字体版权。" & vbNewLine & "正如windows系统一样，我们提供的只是系统本身，字体安装使用属于用户的个人行为，本软件及软件著作者不承担文字版权的所有法律责任。你可以随时替换掉本程序所需字库的所有字体，更改成自己所要练习的各种字体。" & vbNewLine & "如果你同意此版权声明，程序将继续运行，如果你不承认此版权声明，程序将立即退出。感谢你的支持和厚爱。", Nothing) Then
                            End
                        Else
                            RwIni.isection = "Base"
                            RwIni.iKey = "ShowMSG"
                            RwIni.iValue = True
                            RwIni.WriteIni()
                        End If

                End Select
        End Select
    End Sub
    Private Sub MyChat_ReStream(s As MemoryStream)
        WinMs = s
    End Sub


    ''' <summary>
    ''' Entry 0 stands for all pages and entries 1..pCount for single pages, so a SelectedIndex
    ''' equals the page ID that the print and save handlers pass on.
    ''' </summary>
    Private Sub bindUserType()
        Dim pn As New ObservableCollection(Of PageNum)
        Dim ps0 As New PageNum
        ps0.ID = 0
        ps0.Info = "全部"
        pn.Add(ps0)
        For i = 1 To PageLi.pCount
            Dim ps As New PageNum
            ps.ID = i
            ps.Info = "第" & i & "页"
            pn.Add(ps)
        Next

        PrintPn.ItemsSource = pn
        PrintPn.SelectedValuePath = "ID"
        PrintPn.DisplayMemberPath = "Info"
    End Sub
    ''' <summary>
    ''' PageLi may raise this off the UI thread, so each action is marshalled with
    ''' Dispatcher.Invoke; "ModiOk" rebuilds the page list because the page count may have changed.
    ''' </summary>
    Private Sub PageLi_ReAction(Act As String) Handles PageLi.ReAction
        Select Case Act
            Case "ModiOk"
                Dim h0 As New ComboBoxHandler(AddressOf bindUserType)
                Dispatcher.Invoke(h0)
            Case "ShowLoading"
                Dim h As New WaitHandler(AddressOf WaitShow)
                Dispatcher.Invoke(h, True)
            Case "HideLoading"
                Dim h As New WaitHandler(AddressOf WaitShow)
                Dispatcher.Invoke(h, False)
        End Select
    End Sub
    ''' <summary>
    ''' Switches only between Visible and Hidden; a Collapsed overlay is left untouched.
    ''' </summary>
    Private Sub WaitShow(s As Boolean)
        If Not s Then
            If Wait.Visibility = Windows.Visibility.Visible Then
                Wait.Visibility = Windows.Visibility.Hidden
            End If
            Exit Sub
        End If
        If Wait.Visibility = Windows.Visibility.Hidden Then
            Wait.Visibility = Windows.Visibility.Visible
        End If

    End Sub

    Private Sub BgOp_ValueChanged(sender As Object, e As RoutedPropertyChangedEventArgs(Of Double))
        BgOp.Tag = BgOp.Value.ToString '这个是用来绑定用的值类型
        ThreadPool.QueueUserWorkItem(Sub()
                                         Application.Current.Dispatcher.BeginInvoke(
                   DispatcherPriority.SystemIdle,
                   New Action(Sub() SetDigeOp()))

                                     End Sub)
    End Sub
    Private Sub SetDigeOp()
        PageLi.ModiDigeOp(BgOp.Value)
    End Sub
    ''' <summary>
    ''' End terminates the whole process, which also stops Slp's thread and any other foreground
    ''' threads.
    ''' </summary>
    Private Sub Window3_Closed(sender As Object, e As EventArgs) Handles Me.Closed
        End
    End Sub
    ''' <summary>
    ''' Creates an element of type T on its own STA thread and renders it into container through a
    ''' HostVisual/VisualTarget pair, so the element's work does not block this window's dispatcher.
    ''' </summary>
    Private Sub createChildInNewThread(Of T As {New, UIElement})(ByVal container As ContentControl)
        Dim visual As New HostVisual()
        Dim host As New VisualHost(visual)
        container.Content = host

        Dim thrd As New Thread(
        Sub()
            Dim target As VisualTarget = New VisualTarget(visual)
            Dim elem As New T()
            ' 此方法只能把 elem 布局到 (0, 0).(renderSize.Width, renderSize.Height)
            elem.Arrange(New Rect(New Point(0, 0), host.RenderSize))
            target.RootVisual = elem
            ' 很重要，否则窗体不能正常显示
            Threading.Dispatcher.Run()
        End Sub)
        thrd.SetApartmentState(ApartmentState.STA)
        ' As a background thread it does not keep the process alive after the window closes.
        thrd.IsBackground = True
        thrd.Start()

    End Sub
    Private Sub MButton_Click_1(sender As Object, e As RoutedEventArgs)
        ' \p{P} removes every Unicode punctuation character; □ is a symbol, not punctuation, so
        ' the space placeholders survive.
        Dim r As New Regex("\p{P}")
        TxtCon.Text = r.Replace(TxtCon.Text, "")

    End Sub
    ''' <summary>
    ''' PowerEve is raised by WindowBase; the Weixin window opens modally.
    ''' </summary>
    Private Sub Window3_PowerEve(s As String) Handles Me.PowerEve
        Dim win As New Weixin()
        win.ShowDialog()

    End Sub

    Private Sub TxtCon_PreviewTextInput(sender As Object, e As TextCompositionEventArgs)
        System.Diagnostics.Trace.WriteLine(e.Text)
    End Sub

    Private Sub TxtCon_PreviewKeyDown(sender As Object, e As KeyEventArgs) Handles TxtCon.PreviewKeyDown
        ' Space is swallowed and □ is typed instead, matching the placeholder used for pasted and
        ' loaded text; the caret is then moved past the inserted character with nothing selected.
        If e.Key = Key.Space Then
            e.Handled = True
            TxtCon.SelectedText = "□"
            TxtCon.SelectionStart += 1
            TxtCon.SelectionLength = 0            '然后将选择文本的长度设置为0
        End If
    End Sub

    Private Sub CommandBinding_CanExecute(sender As Object, e As CanExecuteRoutedEventArgs)
        Trace.WriteLine(e.Command)
        e.Handled = True
        ' Only answers whether there is text to paste; CommandBinding_Executed inserts it.
        e.CanExecute = System.Windows.Forms.Clipboard.ContainsText()
    End Sub

    ''' <summary>
    ''' Pasted text gets the same whitespace-to-□ mapping as loaded files; "a\tb" becomes "a□b" and
    ''' the caret advances by its length, 3.
    ''' </summary>
    Private Sub CommandBinding_Executed(sender As Object, e As ExecutedRoutedEventArgs)
        Dim a As String = System.Windows.Forms.Clipboard.GetText()
        Dim r As New Regex("\s")
        Dim b As String = r.Replace(a, "□")
        TxtCon.SelectedText = b '插入文本
        TxtCon.SelectionStart += Len(b)         '设置插入符位置
        TxtCon.SelectionLength = 0
        e.Handled = True
    End Sub
End Class
