''' <summary>
''' Holds named Short codes for status and warning results, grouped by review area, with each group
''' in its own numeric block. Every member is a fixed constant, so nothing here is computed or
''' changes at run time.
''' </summary>
Module wp_codes
    ' Warning Codes
    '  Global Warning Variables
    Public Const WP_ERR As Short = -1
    ''' <summary>
    ''' WP_ERR is the only negative code and WP_EOF the only zero; all other codes in this module
    ''' are positive.
    ''' </summary>
    Public Const WP_EOF As Short = 0
    ''' <summary>
    ''' Codes 1 to 5 run without gaps, from the missing-section check through to the table row
    ''' count.
    ''' </summary>
    Public Const WP_NOSEC As Short = 1
    Public Const WP_NOSUBSEC As Short = 2
    Public Const WP_NOTBLHDR As Short = 3
    Public Const WP_TBLCOLS As Short = 4
    Public Const WP_TBLROWS As Short = 5

    '  Header Format Variables
    Public Const WP_FMT_HD As Short = 100
    Public Const WP_FMT_AI As Short = 101
    Public Const WP_FMT_WP As Short = 102

    ''' <summary>
    ''' These 1000-range format codes are kept apart from the 100-range header formats above, and
    ''' 1001 to 1009 are not assigned.
    ''' </summary>
    Public Const WP_FMT_I As Short = 1000
    Public Const WP_FMT_PT As Short = 1010
    Public Const WP_FMT_LF As Short = 1011
    Public Const WP_FMT_NO As Short = 1012

    '   Title Style Unit Modules
    Public Const WP_TTLX As Short = 113

    '   Rev extract headers
    Public Const WP_PMFMT As Short = 103
    ''' <summary>
    ''' WP_PMNM is 214, outside the 100-range where its partner WP_PMFMT sits at 103.
    ''' </summary>
    Public Const WP_PMNM As Short = 214

    '   Limitation of Funds headers
    Public Const WP_LDFMT As Short = 313
    Public Const WP_LDNM As Short = 314

    '   Instruction Review Header
    Public Const WP_INSFMT As Short = 323
    Public Const WP_INSNM As Short = 324
    Public Const WP_INSERR As Short = 325

    '  Initial Format Variables
    Public Const WP_FMT_II As Short = 2000

    ' Technical Criteria
    '  Global Techincal Warning Variables
    Public Const WP_TECH_DAYSFLOAT As Short = 20714

    ' Personnel Criteria
    '  Personnel Review Warning Variables 2080X
    Public Const WP_PERS_NONE As Short = 20801
    ''' <summary>
    ''' The personnel block runs from 20801 to 20821 with no gaps, so the next free personnel code
    ''' is 20822.
    ''' </summary>
    Public Const WP_PERS_NOCTG As Short = 20802
    Public Const WP_PERS_NORATE As Short = 20803
    Public Const WP_PERS_BADRATE As Short = 20804
    Public Const WP_PERS_RATEHI As Short = 20805
    Public Const WP_PERS_RATELO As Short = 20806
    Public Const WP_PERS_NODAYS As Short = 20807
    Public Const WP_PERS_BADDAYS As Short = 20808
    Public Const WP_PERS_DAYSHI As Short = 20809
    Public Const WP_PERS_NOGR As Short = 20810
    Public Const WP_PERS_BADGR As Short = 20811
    Public Const WP_PERS_NOTTL As Short = 20812
    Public Const WP_PERS_BADTTL As Short = 20813
    Public Const WP_PERS_DAYSFLOAT As Short = 20814
    Public Const WP_PERS_EMPTY As Short = 20815
    Public Const WP_PERS_NULL As Short = 20816
    Public Const WP_PERS_NAME As Short = 20817
    Public Const WP_PERS_FUNC As Short = 20818
    Public Const WP_PERS_WPN As Short = 20819
    Public Const WP_PERS_NOWPN As Short = 20820
    Public Const WP_PERS_NOTC As Short = 20821

    '  Government-owned Materials 2109X
    Public Const WP_EMO_NOSUM As Short = 21090
    Public Const WP_EMO_NOTOT As Short = 21091
    Public Const WP_EMO_XINST As Short = 21092

    ' Instruction to Contractor Criteria
    '  Instruction to Contractor Warning Variables
    Public Const WP_ISTC_DURHI As Short = 30000
    Public Const WP_ISTC_DURLO As Short = 30001

    Public Const WP_ISTC_GRLO As Short = 31000
    Public Const WP_ISTC_OHLO As Short = 31001
    Public Const WP_ISTC_OHHI As Short = 31002
    ''' <summary>
    ''' 31003 is not assigned between WP_ISTC_OHHI and WP_ISTC_OHINSTLO.
    ''' </summary>
    Public Const WP_ISTC_OHINSTLO As Short = 31004
    Public Const WP_ISTC_OHINSTHI As Short = 31005
    Public Const WP_ISTC_TRVHI As Short = 31006
    Public Const WP_ISTC_C4HI As Short = 31007
    Public Const WP_ISTC_C4GRHI As Short = 31008
    Public Const WP_ISTC_NOC1 As Short = 31009
    Public Const WP_ISTC_NOBF As Short = 31010
    Public Const WP_ISTC_BFLO As Short = 31011

    Public Const WP_ISTC_PDGOH As Short = 31012
    Public Const WP_ISTC_PDGEQ As Short = 31013
    Public Const WP_ISTC_PDGGR As Short = 31014
    ''' <summary>
    ''' Every code is a Short, so a new value must stay at or below 32767; 31015 is the highest code
    ''' defined here.
    ''' </summary>
    Public Const WP_ISTC_PDGTR As Short = 31015
End Module
