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

End Module
