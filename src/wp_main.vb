Module wp_main
    '  Global Variables
    Private Const cVer As String = "WP Validator 2.2.1"

    ''' <summary>
    ''' Public module fields, so the whole program shares one copy.
    ''' </summary>
    Public ru As Short
    Public repl As Boolean
    Public pgm As Boolean
    Public chk_cat1 As Boolean
    Public chk_part As Boolean

    Public fri As Short
    Public frs As String

    Public log As New wp_log

    ''' <summary>
    ''' Asks for the work plan, runs every check on it in Word and reports what was found.
    ''' </summary>
    Sub Main()
        Dim f As String = getFileOpen("", "", "Word documents (*.doc;*.docx)|*.doc;*.docx", "doc", cVer)
        If f = "" Then Exit Sub
        If Not parse_fn(f) Then Exit Sub

        wfile = f
        init_const(ru <> 0)
        init_const_sec()
        init_const_kwd()
        exc_init(ru)
        init_data()

        If Not msw_open(f) Then
            MsgBox(cNoFile & vbLf & f, MsgBoxStyle.Exclamation, cVer)
            Exit Sub
        End If

        If Not parse() Then
            errad(kwd(ru, k_parse))
        ElseIf chk_sec() Then
            ' The cross checks read erfl to skip the tables that failed.
            erfl(1) = chk_tech()
            erfl(2) = chk_pers()
            erfl(3) = chk_fin()
            erfl(4) = chk_equ()
            erfl(5) = chk_odc()
            xmdays()
            xgrants()
            xfunds()
            xequ()
            xodc()
            norms()
        End If

        Dim ef As String = src_dir & prjno & ".err"
        Dim wf As String = src_dir & prjno & ".wrn"
        errs.file(ef)
        wrns.file(wf)
        Dim m As String = cFin & vbLf
        If errs.Count = 0 Then m = m & cNoErr Else m = m & cErrNo & ef
        If wrns.Count = 0 Then m = m & vbLf & cNoWrn Else m = m & vbLf & cWrnNo & wf
        If infs.Count > 0 Then m = m & vbLf & cInfs & vbLf & infs.Text
        MsgBox(m, MsgBoxStyle.Information, cVer)

        ' The document stays open in Word, with the faulty cells highlighted.
        Application.Visible = True
    End Sub

End Module
