''' <summary>
''' Checks that the Word document starts with four header lines in a fixed order. It moves to the
''' top, then compares each line read downward with the hdr text for the ru value that parse_fn set.
''' parse stops at the first header that fails.
''' </summary>
Module wp_parse

    Public Function parse() As Boolean
        On Error GoTo L1

        ms_word.Application.Selection.HomeKey(Unit:=wdStory)

        If Not parse_hd(WP_FMT_AI, h_a1) Then Exit Function
        If Not parse_hd(WP_FMT_WP, h_wp) Then GoTo L1
        If Not parse_hd(WP_FMT_I, h_1) Then GoTo L1
        If Not parse_hd(WP_FMT_PT, h_1pt) Then GoTo L1

        Return True
L1:
        Return False
    End Function

    Public Function parse_hd(ByVal x_no As Short, ByVal i As Short) As Boolean
        Dim tx1, tx2 As String

        tx1 = hdr(ru, i)
        tx2 = ms_word.msw_down()

        If ms_word.msw_err Then exc_global(WP_ERR) : Exit Function
        If ms_word.msw_eof Then exc_global(WP_EOF) : Exit Function

        ' A mismatch is reported, but it only fails the check when exc_stop is set; otherwise
        ' parsing goes on.
        If tx2 <> tx1 Then exc_strstr(x_no, tx1, tx2) : If exc_stop Then GoTo L0

        Return True
L0:
        Return False
    End Function

End Module
