''' <summary>
''' Holds every fixed text the validator uses, in English and Russian, and switches a set of shared
''' public strings to one language at run time. Each message exists twice as a private constant,
''' with an E or R suffix. init_const copies one of the two sets into the public c* variables, which
''' stay Nothing until it runs and all change together when it runs again. The h_ and k_ numbers are
''' the second index of the hdr and kwd tables, whose first index is 0 for English and 1 for
''' Russian. init_const_sec and init_const_kwd fill those tables from literals and private constants
''' only, so they can run before or after init_const.
''' </summary>
Module wp_const
    ''' <summary>
    ''' Space-separated tokens with a space at both ends, so each token, including the first and the
    ''' last, can be matched as a space-framed word. For example, searching for ' 1 ' finds only the
    ''' single-digit entry, while a bare '1' would also be found inside '1.1', '2.1', '3.1' and the
    ''' rest. The list runs through dotted pairs from 1.1 to 5.2, with 4.x going up to 4.9, and then
    ''' the plain numerals 1 to 5.
    ''' </summary>
    Public Const wpnx As String = " 1.1 1.2 1.3 1.4 2.1 2.2 2.3 2.4 3.1 3.2 3.3 3.4 4.1 4.2 4.3 4.4 4.5 4.6 4.7 4.8 4.9 5.1 5.2 1 2 3 4 5 "
    ''' <summary>
    ''' Every code is seven characters: a three-letter group, a hyphen and a three-letter subgroup,
    ''' separated by single spaces. The code at zero-based position k therefore starts at character
    ''' 8*k+1 (1-based), e.g. BIO-BCH at 1, BIO-CGM at 9 and BIO-ECO at 17. Each group ends with its
    ''' own OTH code. Unlike wpnx, this string has no space before the first code or after the last.
    ''' </summary>
    Public Const tech As String = "BIO-BCH BIO-CGM BIO-ECO BIO-IMU BIO-MIB BIO-NUT BIO-PAB BIO-PAT BIO-PHA BIO-PHS BIO-RAD BIO-OTH CHE-ANL CHE-IND CHE-POL CHE-RAD CHE-SYN CHE-THE CHE-OTH ENV-APC ENV-EHS ENV-MIN ENV-MRA ENV-RED ENV-RWT ENV-SEM ENV-SPC ENV-WDS ENV-WPC ENV-OTH FIR-DEC FIR-ENG FIR-EXP FIR-FUC FIR-FUE FIR-INS FIR-ISO FIR-MAT FIR-MOD FIR-NOT FIR-NSS FIR-REA FIR-OTH FUS-HSF FUS-ICS FUS-MCS FUS-PLA FUS-OTH INF-COM INF-DAT INF-ELE INF-IMA INF-SIG INF-SOF INF-OTH INS-DET INS-MEA INS-OTH MAN-COM MAN-MAT MAN-MCH MAN-MPS MAN-PDM MAN-ROB MAN-TRI MAN-OTH MAT-ALL MAT-CER MAT-COM MAT-ELE MAT-EXP MAT-SYN MAT-OTH NNE-BCM NNE-EPP NNE-FCN NNE-FUE NNE-GEN NNE-HCS NNE-MEC NNE-SOL NNE-OTH OTH-AGR OTH-BIT OTH-ELE OTH-OTH OBS-GEO OBS-NAT OBS-OTH PHY-ANU PHY-NGD PHY-OPL PHY-PFA PHY-PLS PHY-RAW PHY-SSP PHY-STM PHY-OTH SAT-AER SAT-AST SAT-EXP SAT-MAS SAT-SAF SAT-STM SAT-SUF SAT-UNM SAT-VEC SAT-OTH"
    ' Текст таблицы заголовка
    ' Document header texts 
    ' Код, используемый для вставки заголовка
    ' Код, возращаемый при проверке заголовка
    ' Header texts 
    Public Const h_a1 As Short = 0 ' Annex I
    ''' <summary>
    ''' The h_ numbers run from 0 to 30 with no gaps and serve as the second index into hdr. Adding
    ''' a heading therefore needs a new number here, a larger upper bound on hdr and an English and
    ''' a Russian entry in init_const_sec. Two names with the same number would share one slot, and
    ''' the later assignment would win.
    ''' </summary>
    Public Const h_wp As Short = 1 ' Work Plan
    Public Const h_1 As Short = 2 ' I. Summary Project Information
    Public Const h_1pt As Short = 3 ' 1. Project Title
    Public Const h_1pm As Short = 4 ' 2. Project Manager
    Public Const h_1i As Short = 5 ' 3. Participating Institutions
    Public Const h_1il As Short = 6 ' 3.1. Leading Institution
    Public Const h_1ip As Short = 7 ' 3.2. Other Participating Institutions
    Public Const h_1f As Short = 8 ' 4. Foreign Collaborators/Partners
    Public Const h_1fc As Short = 9 ' 4.1. Collaborators
    Public Const h_1fp As Short = 10 ' 4.2. Partners
    Public Const h_1dur As Short = 11 ' 5. Project Duration
    Public Const h_1le As Short = 12 ' 6. Project Location and Equipment
    Public Const h_2 As Short = 13 ' II. Specific Information
    Public Const h_2i As Short = 14 ' 1. Introduction and Overview
    Public Const h_2res As Short = 15 ' 2. Expected Results and Their Application
    Public Const h_2istc As Short = 16 ' 3. Meeting ISTC Goals and Objectives
    Public Const h_2sc As Short = 17 ' 4. Scope of Activities
    Public Const h_2f As Short = 18 ' 5. Role of Foreign Collaborators/Partners
    Public Const h_2ta As Short = 19 ' 6. Technical Approach and Methodology
    Public Const h_2ts As Short = 20 ' 7. Technical Schedule
    Public Const h_2p As Short = 21 ' 8. Personnel Commitments
    Public Const h_2pc As Short = 22 ' 8.1. Individual participants
    Public Const h_2pr As Short = 23 ' 8.2. Managerial responsibilities
    Public Const h_2fin As Short = 24 ' 9. Financial Information
    Public Const h_2em As Short = 25 ' 10. Equipment and Materials Summary
    ''' <summary>
    ''' Numbers 25 and 26 cover two word orders of the section 10 heading. init_const_sec gives them
    ''' different English texts but the same Russian text, so row 1 of hdr cannot tell them apart.
    ''' </summary>
    Public Const h_2me As Short = 26 ' 10. Materials and Equipment Summary
    Public Const h_2eq As Short = 27 ' 10.1. Equipment Summary
    Public Const h_2mt As Short = 28 ' 10.2. Materials Summary
    Public Const h_2sgl As Short = 29 ' 10.3. Single Equipment/Materials Items
    Public Const h_2odc As Short = 30 ' 10.4. Other Direct Costs Summary
    ''' <summary>
    ''' The first index is the language: 0 for English and 1 for Russian, matching r = True meaning
    ''' Russian in init_const. The second index is an h_ number. With upper bounds 1 and 30, the
    ''' table holds 2 by 31 strings, one per heading per language, and init_const_sec assigns every
    ''' slot.
    ''' </summary>
    Public hdr(1, 30) As String

    ''' <summary>
    ''' The k_ numbers run from 0 to 10 and index kwd the same way h_ indexes hdr. They group status
    ''' texts (0 to 2), institution labels (3 and 4), the choice words Insert, Replace, Skip and
    ''' Cancel (5 to 8), a missing-heading text (9) and a not-set marker (10).
    ''' </summary>
    Public Const k_err As Short = 0 ' Unknown error
    Public Const k_abort As Short = 1 ' Validation terminated
    Public Const k_parse As Short = 2 ' Incorrect document format - validation terminated
    Public Const k_li As Short = 3 ' Leading Institution
    Public Const k_pi As Short = 4 ' Participant Institution
    Public Const k_ins As Short = 5 ' Insert
    Public Const k_rep As Short = 6 ' Replace
    Public Const k_skp As Short = 7 ' Skip
    Public Const k_can As Short = 8 ' Cancel
    Public Const k_hd As Short = 9 ' Missing Heading
    Public Const k_none As Short = 10 ' Not set
    ''' <summary>
    ''' Declared with 51 slots per language; init_const_kwd assigns indexes 0 to 10 in both rows,
    ''' and the remaining slots keep their default value of Nothing.
    ''' </summary>
    Public kwd(1, 50) As String

    ' Ключевые слова:
    ' Common key words
    Public cLead As String
    ''' <summary>
    ''' These public strings hold the text for the active language. init_const assigns them from the
    ''' private E or R constants further down, and reading one before that call yields Nothing.
    ''' Several of them are fragments meant to be joined, so their leading and trailing spaces,
    ''' colons and commas matter and should be kept when a text is edited.
    ''' </summary>
    Public cInst As String
    Public cRec As String
    Public cTask As String
    Public cCat As String
    Public cNone As String
    Public cErrh As String
    Public cNoFile As String
    Public cNoErr As String
    Public cNoWrn As String
    Public cFin As String
    Public cErrNo As String
    Public cWrnNo As String
    Public cAbort As String
    Public cErrUn As String
    Public cErrs As String

    ' Ошибки в проверке:
    ' Error messages
    Public cErrMax As String
    ''' <summary>
    ''' Error texts. Some of them are whole messages. Others end with a space, a colon or a comma,
    ''' or begin with one, so that a name, a number or another fragment can be placed next to them
    ''' in a composed message.
    ''' </summary>
    Public cErrSc As String
    Public cErrSecs As String
    Public cErr As String
    Public cErrPt As String
    Public cErrSec As String
    Public cErrSub As String
    Public cErrTbl As String
    Public cErrTbs As String
    Public cErrTbx As String
    Public cErrBad As String
    Public cErrSum As String
    Public cErrClms As String
    Public cErrRows As String
    Public cErrTot As String
    Public cErrPer As String
    Public cErrCat As String
    Public cErrTbn As String
    Public cErrTbh As String
    Public cErrQtrs As String
    Public cErrHdr As String
    Public cErrRow As String
    Public cErrInn As String
    Public cErrNoi As String
    Public cErrItex As String
    Public cErrTotE As String
    Public cErrToti As String
    Public cErrItmm As String
    Public cErrItmp As String
    Public cErrDnf As String
    Public cErrDur As String
    Public cErrFn As String
    Public cErrTwh As String
    Public cErrUxl As String
    Public cErrPch As String
    Public cErrPcx As String
    Public cErrPca As String
    Public cErrPcn As String
    Public cErrXmd As String
    Public cErrXgrc As String
    Public cErrXgr As String
    Public cErrXgrt As String
    Public cErrXgrd As String
    Public cErrFt As String
    Public cErrFs As String
    Public cErrFs1g As String
    Public cErrFs2g As String
    Public cErrFs3g As String
    Public cErrFs4g As String
    Public cErrFsEc As String
    Public cErrFsEn As String
    Public cErrFsMt As String
    Public cErrFsBf As String
    Public cErrFsTe As String
    Public cErrFsCom As String
    Public cErrFsSub As String
    Public cErrFsLog As String
    Public cErrFsOdc As String
    Public cErrFsTc As String
    Public cErrFsTn As String
    Public cErrEmx As String
    Public cErrEcx As String
    Public cErrQ12 As String
    Public cErrYr As String
    Public cErrEmq As String
    Public cErrEmm As String
    Public cErrXo As String
    Public cErrXop As String

    ''' <summary>
    ''' Warning texts, grouped like the error texts. cWrns and cWrnMax carry the list heading and
    ''' the over-limit message. The Equ/Eqk/Eqr, Mat/Mtk/Mtr and Odc/Odk/Odr triples each pair a
    ''' missing-subsection text with a missing in-kind text and a missing recipient-purchase text.
    ''' </summary>
    Public cWrns As String
    Public cWrnMax As String
    Public cWrnCat As String
    Public cWrnIn As String
    Public cWrnEqu As String
    Public cWrnEqk As String
    Public cWrnEqr As String
    Public cWrnMat As String
    Public cWrnMtk As String
    Public cWrnMtr As String
    Public cWrnOdc As String
    Public cWrnOdk As String
    Public cWrnOdr As String
    Public cWrnNgr As String
    Public cWrnNot As String
    Public cWrnNol As String
    Public cWrnNoh As String
    Public cWrnNoi As String

    ''' <summary>
    ''' Information texts come first, then the public copies of the part, section and subsection
    ''' titles. Their English and Russian sources put ^w in the gaps between words instead of plain
    ''' spaces, unlike the headings stored in hdr.
    ''' </summary>
    Public cInfs As String
    Public cInfMax As String
    Public cPart1 As String
    Public cPart2 As String
    Public cPart2a As String
    Public cTitle As String
    Public cPM As String
    Public cInsts As String
    Public cInstLead As String
    Public cInstOth As String
    Public cCps As String
    Public cCols As String
    Public cPtns As String
    Public cDur As String
    Public cLoq As String
    Public cIntro As String
    Public cRes As String
    Public cGoals As String
    Public cScope As String
    Public cRole As String
    Public cMeth As String
    Public cTech As String
    Public cPers As String
    Public cPersInd As String
    Public cPersOrg As String
    Public cExp As String
    Public cEqm As String
    Public cEqma As String
    Public cEqu As String
    Public cMat As String
    Public cItems As String
    Public cOdc As String
    Public cTechSubtask As String
    Public cTechDays As String
    Public cTechTotal As String
    ''' <summary>
    ''' This error text sits among the title and schedule strings because it belongs to the
    ''' technical schedule group that init_const assigns together with cTechSubtask, cTechDays and
    ''' cTechTotal.
    ''' </summary>
    Public cErrTec As String
    Public cPersCat1 As String
    Public cPersCat2 As String
    Public cPersCat3 As String
    Public cPersCat3x As String
    Public cPersCat4 As String
    Public cPersCat4x As String
    Public cPersRni As String
    Public cPersRl As String
    Public cPersRh As String
    Public cPersDh As String
    Public cPers4h As String
    Public cExpTbl As String
    Public cExpAll As String
    Public cExpLead As String
    Public cExpInst As String
    Public cExp4h As String
    Public cExpTh As String
    Public cEquTbk As String
    Public cEquTbr As String
    Public cEquh As String
    Public cMatTbk As String
    Public cMatTbr As String
    Public cMath As String
    Public cMaths As String
    Public cEmh As String
    Public cEqukx As String
    Public cEqurb As String
    Public cEqukb As String
    Public cEqurx As String
    Public cMatkx As String
    Public cMatrb As String
    Public cMatkb As String
    Public cMatrx As String
    Public cEqTotal As String
    Public cEqSubtotal As String
    Public cEquInx As String
    Public cEquSingle As String
    Public cOdcTbk As String
    Public cOdcTbr As String
    Public cOdch As String
    Public cOdckx As String
    Public cOdcrb As String
    Public cOdckb As String
    Public cOdcrx As String

    ' English
    Const cLeadE As String = "Leading Institution"
    ''' <summary>
    ''' The trailing space means that appending a number reads as 'Participant Institution 2'.
    ''' cLeadE has no trailing space, and the participant keyword that init_const_kwd stores in kwd
    ''' has none either.
    ''' </summary>
    Const cInstE As String = "Participant Institution "
    Const cRecE As String = "Recipient"
    Const cTaskE As String = "Task "
    Const cCatE As String = "Category "
    Const cNoneE As String = "None"
    Const cErrhE As String = "Error"
    Const cNoFileE As String = "File cannot be opened"
    Const cFinE As String = "Validation completed"
    Const cNoErrE As String = "No errors"
    Const cNoWrnE As String = "No warnings"
    ''' <summary>
    ''' Both this text and cWrnNoE end with a space so that a file name can follow directly after
    ''' them.
    ''' </summary>
    Const cErrNoE As String = "Errors listed in file "
    Const cWrnNoE As String = "Warnings listed in file "
    Const cAbortE As String = "File cannot be processed"
    Const cErrUnE As String = "Unknown Error"
    Const cErrsE As String = "Errors: "

    ' Errors: 
    Const cErrMaxE As String = "Maximum error number exceeded"
    ''' <summary>
    ''' cErrScE ends with a space for a section name to follow. cErrSecsE is a complete sentence,
    ''' and its own wording says that checking stops at that point.
    ''' </summary>
    Const cErrScE As String = "Error in Section "
    Const cErrSecsE As String = "Incorrect section sequence. No further validation done."
    Const cErrE As String = "Unknown error: "
    Const cErrPtE As String = "Missing Part "
    Const cErrSecE As String = "Section missing : "
    Const cErrSubE As String = "Subsection missing : "
    Const cErrTblE As String = "Table missing : "
    Const cErrTbsE As String = "No tables in subsection: "
    Const cErrTbxE As String = "Table contains errors: "
    Const cErrBadE As String = "Unrecognizable or misplaced text in cells"
    Const cErrSumE As String = "Incorrect values in cells"
    Const cErrClmsE As String = "Invalid number of columns: "
    Const cErrRowsE As String = "Invalid number of rows: "
    ''' <summary>
    ''' Starts with a colon and a space, so the name it follows, such as a table name, comes first.
    ''' init_const copies it into cErrTot, while the similarly named cErrTotEE goes into cErrTotE
    ''' and is a different message: a total row that appears before the end of the table.
    ''' </summary>
    Const cErrTE As String = ": The last row is not totals."
    Const cErrPerE As String = "No personnel tables for "
    Const cErrCatE As String = ", category "
    Const cErrTbnE As String = "Table number missing : "
    Const cErrTbhE As String = "Table header missing : "
    Const cErrQtrsE As String = "1+2 quarters greater than year 1 values: "
    Const cErrHdrE As String = "Errors in table header: "
    Const cErrRowE As String = "Unrecognizable format in row "
    Const cErrInnE As String = "Illegal inst reference in row "
    Const cErrNoiE As String = "Data row for no institute: "
    Const cErrItexE As String = "Total expenses cannot be distributed over quarters indicated for item "
    Const cErrTotEE As String = "Total before the end of the table: "
    Const cErrTotiE As String = "No subtotal for "
    Const cErrItmmE As String = "Too few single item tables"
    Const cErrItmpE As String = "Too many single item tables"
    Const cErrDnfE As String = "Project duration not found"
    Const cErrDurE As String = "Project duration incorrect: "
    ''' <summary>
    ''' The required file name pattern is written out in the message itself: the project number, a
    ''' hyphen, then we or wr before the extension. The Russian twin states the same pattern.
    ''' </summary>
    Const cErrFnE As String = "File name must be N-we.doc or N-wr.doc, where N stands for the project number"
    Const cErrTwhE As String = "Table without header: "
    Const cErrUxlE As String = "Unexpected text instead of table: "
    ''' <summary>
    ''' These four texts work in pairs. cErrPch and cErrPcx each end in a colon, so the heading that
    ''' was found and the heading that was expected can follow them. cErrPca and cErrPcn are worded
    ''' to surround a heading name and say what must come after that heading.
    ''' </summary>
    Const cErrPchE As String = "Incorrect heading:"
    Const cErrPcxE As String = "Expected:"
    Const cErrPcaE As String = "After the heading "
    Const cErrPcnE As String = "there must be either a table or "

    Const cErrXmdE As String = "Total man-days in Personnel Commitments different from the total in Technical Schedule"
    ''' <summary>
    ''' These four fragments form one sentence when read in the order Xgrc, Xgr, Xgrt, Xgrd, with a
    ''' category numeral after the first and a recipient after the second. For example: 'Category II
    ''' grants for Leading Institution in Table 1 differ from the value in Personnel Commitments'.
    ''' The Russian fragments keep the same order, but a comma stands where the English has ' grants
    ''' for '.
    ''' </summary>
    Const cErrXgrcE As String = "Category "
    Const cErrXgrE As String = " grants for "
    Const cErrXgrtE As String = " in Table 1"
    Const cErrXgrdE As String = " differ from the value in Personnel Commitments"
    Const cErrFtE As String = "Total funding in Table 1 is different from funds allocated"
    ''' <summary>
    ''' Ends with 'Year ' so that a year number can follow. The cErrFs1gE to cErrFsTnE texts below
    ''' name the budget line concerned: the four grant categories, capital and non-capital
    ''' equipment, materials, the other direct cost items, and the two kinds of travel.
    ''' </summary>
    Const cErrFsE As String = "Sum over institutes differs from the value in Table 1 - Year "
    Const cErrFs1gE As String = "Category I grants"
    Const cErrFs2gE As String = "Category II grants"
    Const cErrFs3gE As String = "Category III grants"
    Const cErrFs4gE As String = "Category IV grants"
    Const cErrFsEcE As String = "Capital equipment"
    Const cErrFsEnE As String = "Non-capital equipment"
    Const cErrFsMtE As String = "Materials"
    Const cErrFsBfE As String = "Bank fees"
    Const cErrFsTeE As String = "Technological energy"
    Const cErrFsComE As String = "Communications"
    Const cErrFsSubE As String = "Subcontracts"
    Const cErrFsLogE As String = "Logistics"
    Const cErrFsOdcE As String = "Other direct costs"
    Const cErrFsTcE As String = "CIS travel"
    Const cErrFsTnE As String = "Non-CIS travel"
    Const cErrEmxE As String = " expenditures differ from the value in Table 1"
    Const cErrEcxE As String = " capital equipment sum differs from the value in Table 1"
    ''' <summary>
    ''' cErrQ12E and cErrYrE start with a colon so they can follow a line name. They say whether a
    ''' mismatch is in quarters 1 and 2 or in a year, and cErrYrE leaves a trailing space for the
    ''' year number. cErrEmqE and cErrEmmE begin with a space so they can follow a preceding word.
    ''' </summary>
    Const cErrQ12E As String = ": quarters 1&2"
    Const cErrYrE As String = ": year "
    Const cErrEmqE As String = " equipment"
    Const cErrEmmE As String = " materials"
    Const cErrXoE As String = " - 5."
    Const cErrXopE As String = " (possibly errors in subsection 10.4)"

    ' Warnings: 
    Const cWrnsE As String = "Warnings:"
    Const cWrnMaxE As String = "Maximum warning number exceeded"
    Const cWrnCatE As String = "No category "
    Const cWrnInE As String = " personnel: "
    Const cWrnEquE As String = "No equipment subsection (possibly misspelled subsection header)"
    Const cWrnEqkE As String = "No equipment provided in kind (possibly misspelled table name)"
    Const cWrnEqrE As String = "No equipment purchased by recipient (possibly misspelled table name)"
    Const cWrnMatE As String = "No materials subsection (possibly incorrect misspelled header)"
    Const cWrnMtkE As String = "No materials provided in kind (possibly misspelled table name)"
    Const cWrnMtrE As String = "No materials purchased by recipient (possibly misspelled table name)"
    Const cWrnOdcE As String = "No ODC subsection (possibly misspelled subsection header)"
    Const cWrnOdkE As String = "No ODC provided in kind (possibly misspelled table name)"
    Const cWrnOdrE As String = "No ODC purchased by recipient (possibly misspelled table name)"
    Const cWrnNgrE As String = "Grants less than 50% of total funding"
    ''' <summary>
    ''' An opening fragment that cWrnNolE or cWrnNohE completes, e.g. 'Total overhead value ' plus
    ''' 'is below the 3% limit'. The Russian versions open with 'Таблица 1' instead and carry the
    ''' dash and the space in the closing fragment. cWrnNoiE opens the per-institution form of the
    ''' same warning.
    ''' </summary>
    Const cWrnNotE As String = "Total overhead value "
    Const cWrnNolE As String = "is below the 3% limit"
    Const cWrnNohE As String = "exceeds 10%"
    Const cWrnNoiE As String = "Overhead value for "

    ' Info: 
    Const cInfsE As String = "Information:"
    Const cInfMaxE As String = "Maximum info number exceeded"

    ' Part, section and subsection titles
    Const cPart1E As String = "I.^wSummary^wProject^wInformation"
    ''' <summary>
    ''' There are two accepted titles for Part II. In Russian, cPart2R and cPart2aR hold the same
    ''' text.
    ''' </summary>
    Const cPart2E As String = "II.^wSpecific^wInformation"
    Const cPart2aE As String = "II.^wDetailed^wProject^wInformation"
    ''' <summary>
    ''' A plain-space form of the Project Title heading. Because it is a module-level Const without
    ''' an access modifier, it is Private, and in this module only init_const_sec uses it, for hdr.
    ''' cTitleE, the ^w form, is what init_const copies into cTitle.
    ''' </summary>
    Const cTitlexE As String = "1. Project Title"
    Const cTitleE As String = "1.^wProject^wTitle"
    Const cPME As String = "2.^wProject Manager"
    Const cInstsE As String = "3.^wParticipating^wInstitutions"
    Const cInstLeadE As String = "3.1.^wLeading^wInstitution"
    Const cInstOthE As String = "3.2.^wOther^wParticipating^wInstitutions"
    Const cCpsE As String = "4.^wForeign^wCollaborators/Partners"
    Const cColsE As String = "4.1.^wCollaborators"
    Const cPtnsE As String = "4.2.^wPartners"
    Const cDurE As String = "5.^wProject^wDuration"
    Const cLoqE As String = "6.^wProject^wLocation^wand^wEquipment"
    Const cIntroE As String = "1.^wIntroduction^wand^wOverview"
    Const cResE As String = "2.^wExpected^wResults^wand^wTheir^wApplication"
    Const cGoalsE As String = "3.^wMeeting^wISTC^wGoals^wand^wObjectives"
    Const cScopeE As String = "4.^wScope^wof^wActivities"
    Const cRoleE As String = "5.^wRole^wof^wForeign^wCollaborators/Partners"
    Const cMethE As String = "6.^wTechnical^wApproach^wand^wMethodology"
    Const cTechE As String = "7.^wTechnical^wSchedule"
    Const cPersE As String = "8.^wPersonnel^wCommitments"
    Const cPersIndE As String = "8.1.^wIndividual^wparticipants"
    Const cPersOrgE As String = "8.2.^wManagerial^wresponsibilities"
    Const cExpE As String = "9.^wFinancial^wInformation"
    Const cEqmE As String = "10.^wEquipment^wand^wMaterials^wSummary"
    Const cEquE As String = "10.1.^wEquipment^wSummary"
    Const cMatE As String = "10.2.^wMaterials^wSummary"
    Const cItemsE As String = "10.3.^wSingle^wEquipment/Materials^wItems"
    Const cOdcE As String = "10.4.^wOther^wDirect^wCosts^wSummary"

    ' Errors in technical schedule
    Const cTechSubtaskE As String = "Subtask "
    ''' <summary>
    ''' cTechSubtaskE ends with a space so that a subtask number can follow. cTechTotalE is written
    ''' in upper case. cErrTecE ends in a colon and a space, while the Russian version ends with the
    ''' word for row and a space, so a row number fits after either.
    ''' </summary>
    Const cTechDaysE As String = "Person*days"
    Const cTechTotalE As String = "TOTAL"
    Const cErrTecE As String = "Technical schedule: subtotal row without total person-days: "

    ' Errors in personnel
    Const cPersCat1E As String = "category i (weapon scientific and technical personnel)"
    ''' <summary>
    ''' Category titles are written in lower case. cPersCat3xE and cPersCat4xE are alternate
    ''' wordings of categories iii and iv, giving the same category under a second description.
    ''' </summary>
    Const cPersCat2E As String = "category ii (other scientific and technical personnel)"
    Const cPersCat3E As String = "category iii (participant personnel)"
    Const cPersCat3xE As String = "category iii (supporting personnel)"
    Const cPersCat4E As String = "category iv (personnel, who will spend less than 22 days per year on the project)"
    Const cPersCat4xE As String = "category iv (personnel, who will work less than 10% of project duration)"
    Const cPersRniE As String = "Noninteger daily rate: "
    ''' <summary>
    ''' The rate and day limits appear only inside these texts: 10 and 35 dollars per day, 250 days
    ''' per year, and 10% of total effort for category IV. Each text ends with a colon or a space so
    ''' that a name or value can follow.
    ''' </summary>
    Const cPersRlE As String = "Daily rate below $10 : "
    Const cPersRhE As String = "Daily rate higher than $35 : "
    Const cPersDhE As String = "Total days exceed 250 per year: "
    Const cPers4hE As String = "Days in Category IV above 10% of total project effort: "

    ' Errors in funding
    Const cExpTblE As String = "TABLE^w1"
    Const cExpAllE As String = "Estimated^wAggregated^wExpenditures^wby^wRecipient"
    Const cExpLeadE As String = "Estimated^wAggregated^wExpenditures^wby^wLeading^wInstitution"
    Const cExpInstE As String = "Estimated^wAggregated^wExpenditures^wby^wParticipant^wInstitution^w"
    Const cExp4hE As String = "Grants for Category IV above the 10% limit: "
    Const cExpThE As String = "Travel expenditures above 10% of the total project cost."

    ' Errors in equipment and materials
    Const cEquTbkE As String = "TABLE 2"
    Const cEquTbrE As String = "TABLE 2-1"
    Const cEquhE As String = "EQUIPMENT SUMMARY"
    Const cMatTbkE As String = "TABLE 3"
    Const cMatTbrE As String = "TABLE 3-1"
    ''' <summary>
    ''' Two spellings of the materials heading, singular and plural. Both Russian versions hold the
    ''' same text.
    ''' </summary>
    Const cMathE As String = "MATERIAL SUMMARY"
    Const cMathsE As String = "MATERIALS SUMMARY"
    Const cEmhE As String = "for Project Agreement #"
    ''' <summary>
    ''' The four check-box lines describe the two states of a table. Either 'in kind' is marked with
    ''' X and 'purchased by recipient' is blank, or the reverse. The materials and other direct cost
    ''' groups repeat these same English texts, while their Russian versions name the kind of item
    ''' or the payer.
    ''' </summary>
    Const cEqukxE As String = "To be provided in kind [ X ]"
    Const cEqurbE As String = "To be purchased by recipient [ ]"
    Const cEqukbE As String = "To be provided in kind [ ]"
    Const cEqurxE As String = "To be purchased by recipient [ X ]"
    Const cMatkxE As String = "To be provided in kind [ X ]"
    Const cMatrbE As String = "To be purchased by recipient [ ]"
    Const cMatkbE As String = "To be provided in kind [ ]"
    Const cMatrxE As String = "To be purchased by recipient [ X ]"
    ''' <summary>
    ''' Row labels for the overall estimated total and for a subtotal, both ending in a colon.
    ''' cEquInxE starts with ' - ' so it can follow other text. cEquSingleE is the heading text of a
    ''' single-item data table.
    ''' </summary>
    Const cEqTotalE As String = "Estimated TOTAL COST:"
    Const cEqSubtotalE As String = "Subtotal:"
    Const cEquInxE As String = " - institute name expected"
    Const cEquSingleE As String = "DATA FOR A SINGLE EQUIPMENT/MATERIALS ITEM"

    ' Errors in other direct costs
    Const cOdcTbkE As String = "TABLE 4"
    ''' <summary>
    ''' The other direct cost captions and check-box lines follow the same pattern as the equipment
    ''' and materials groups above.
    ''' </summary>
    Const cOdcTbrE As String = "TABLE 4-1"
    Const cOdchE As String = "OTHER DIRECT COSTS SUMMARY"
    Const cOdckxE As String = "To be provided in kind [ X ]"
    Const cOdcrbE As String = "To be purchased by recipient [ ]"
    Const cOdckbE As String = "To be provided in kind [ ]"
    Const cOdcrxE As String = "To be purchased by recipient [ X ]"

    ' Russian
    Const cLeadR As String = "Головной Институт"
    ''' <summary>
    ''' The Russian counterparts follow, with the same names ending in R. Most of them keep the
    ''' leading and trailing spaces, colons and commas of the English text, so a message built from
    ''' fragments keeps its spacing in either language.
    ''' </summary>
    Const cInstR As String = "Институт-Участник "
    Const cRecR As String = "Все институты"
    Const cTaskR As String = "Задача "
    Const cCatR As String = "Категория "
    Const cNoneR As String = "Нет"
    Const cErrhR As String = "Ошибка"
    Const cNoFileR As String = "Невозможно открыть файл"
    Const cNoErrR As String = "Ошибок не обнаружено"
    Const cNoWrnR As String = "Предупреждений нет"
    Const cFinR As String = "Проверка завершена"
    Const cErrNoR As String = "Список ошибок в файле "
    Const cWrnNoR As String = "Список предупреждений в файле "
    Const cAbortR As String = "Сбой в работе"
    Const cErrUnR As String = "Неизвестная ошибка"
    Const cErrsR As String = "Ошибки: "

    ' Ошибки в проверке:
    Const cErrMaxR As String = "Превышено максимальное число ошибок"
    Const cErrScR As String = "Ошибка в секции "
    Const cErrSecsR As String = "Неправильная последовательность разделов. Проверка прервана."
    Const cErrR As String = "Неизвестная ошибка: "
    Const cErrPtR As String = "Отсутствует часть "
    Const cErrSecR As String = "Отсутствует раздел: "
    Const cErrSubR As String = "Отсутствует подраздел: "
    Const cErrTblR As String = "Не найдена таблица: "
    Const cErrTbsR As String = "Подраздел пуст: "
    Const cErrTbxR As String = "Ошибки в таблице: "
    Const cErrBadR As String = "Некорректный текст в ячейках"
    Const cErrSumR As String = "Неправильные значения в ячейках"
    Const cErrClmsR As String = "Неправильное число колонок: "
    Const cErrRowsR As String = "Неправильное число строк: "
    Const cErrTR As String = ": Последняя строка не ИТОГО."
    Const cErrPerR As String = "Не найдена таблица персонала: "
    Const cErrCatR As String = ", категория "
    Const cErrTbnR As String = "Отсутстует номер таблицы: "
    Const cErrTbhR As String = "Отсутствует заголовок таблицы: "
    Const cErrQtrsR As String = "Сумма 1+2 кварталов больше, чем значение за 1 год: "
    Const cErrHdrR As String = "Ошибки в заголовке таблицы: "
    Const cErrRowR As String = "Неправильный формат строки "
    Const cErrInnR As String = "Некорректное указание института в строке "
    Const cErrNoiR As String = "Строка данных для неизвестного института: "
    Const cErrItexR As String = "Полная сумма расходов не делится на число кварталов, строка "
    Const cErrTotER As String = "Общая оценочная стоимость указана раньше конца таблицы: "
    Const cErrTotiR As String = "Нет оценочной стоимости: "
    Const cErrItmmR As String = "Не хватает таблиц оборудования/материалов, требующих особого рассмотрения"
    Const cErrItmpR As String = "Лишние таблицы оборудования/материалов, требующих особого рассмотрения"
    Const cErrDnfR As String = "Не найдена продолжительность проекта"
    Const cErrDurR As String = "Неправильная продолжительность проекта: "
    Const cErrFnR As String = "Имя файла должно быть N-we.doc или N-wr.doc, где N - номер проекта"
    Const cErrTwhR As String = "Таблица без заголовка: "
    Const cErrUxlR As String = "Текст вместо таблицы: "
    Const cErrPchR As String = "Неправильное название раздела:"
    Const cErrPcxR As String = "Ожидается:"
    Const cErrPcaR As String = "После заголовка "
    Const cErrPcnR As String = "должна следовать таблица или текст "

    Const cErrXmdR As String = "Полные трудозатраты в списке персонала отличаются от указанных в Техническом календарном плане"
    Const cErrXgrcR As String = "Гранты по категории "
    Const cErrXgrR As String = ", "
    Const cErrXgrtR As String = " - значение в Таблице 1"
    Const cErrXgrdR As String = " не совпадает с данными в списке персонала"
    Const cErrFtR As String = "Сумма расходов в Таблице 1 отличается от суммы, выделенной на проект"
    Const cErrFsR As String = "Сумма по институтам отличается от значения в Таблице 1 - год "
    Const cErrFs1gR As String = "гранты по категории I"
    Const cErrFs2gR As String = "гранты по категории II"
    Const cErrFs3gR As String = "гранты по категории III"
    Const cErrFs4gR As String = "гранты по категории IV"
    Const cErrFsEcR As String = "Основное оборудование"
    Const cErrFsEnR As String = "Неосновное оборудование"
    Const cErrFsMtR As String = "Материалы"
    Const cErrFsBfR As String = "Банковские сборы"
    Const cErrFsTeR As String = "Технологическая энергия"
    Const cErrFsComR As String = "Услуги связи"
    Const cErrFsSubR As String = "Субконтракты/Семинары"
    Const cErrFsLogR As String = "Логистика/таможенные расходы"
    Const cErrFsOdcR As String = "Прочие прямые расходы - Прочие"
    Const cErrFsTcR As String = "Внутренние командировки"
    Const cErrFsTnR As String = "Командировки за пределами СНГ"
    Const cErrEmxR As String = " отличаются от данных Таблицы 1"
    Const cErrEcxR As String = " - расходы на капитальное оборудование отличаются от данных Таблицы 1"
    Const cErrQ12R As String = ": кварталы 1&2"
    Const cErrYrR As String = ": год "
    Const cErrEmqR As String = " - расходы на оборудование"
    Const cErrEmmR As String = " - расходы на материалы"
    Const cErrXoR As String = " - прочие прямые расходы по категории 5."
    Const cErrXopR As String = " (возможно ошибки в подразделе 10.4)"

    ' Warnings: 
    Const cWrnsR As String = "Предупреждения:"
    Const cWrnMaxR As String = "Превышено максимальное число предупреждений"
    Const cWrnCatR As String = "Отсутствует категория "
    Const cWrnInR As String = " в списке персонала: "
    Const cWrnEquR As String = "Нет спецификации оборудования (возможно ошибка в заголовке подраздела)"
    Const cWrnEqkR As String = "Нет оборудования, предоставляемого натурой (возможно ошибка в заголовке таблицы)"
    Const cWrnEqrR As String = "Нет оборудования, закупаемого Исполнителем (возможно ошибка в заголовке таблицы)"
    Const cWrnMatR As String = "Нет спецификации материалов (возможно ошибка в заголовке подраздела)"
    Const cWrnMtkR As String = "Нет материалов, предоставляемых натурой (возможно ошибка в заголовке таблицы)"
    Const cWrnMtrR As String = "Нет материалов, закупаемых Исполнителем (возможно ошибка в заголовке таблицы)"
    Const cWrnOdcR As String = "Нет спецификации прочих прямых расходов (возможно ошибка в заголовке таблицы)"
    Const cWrnOdkR As String = "Нет прочих прямых расходов МНТЦ (возможно ошибка в заголовке подраздела)"
    Const cWrnOdrR As String = "Нет прочих прямых расходов Исполнителя (возможно ошибка в заголовке таблицы)"
    Const cWrnNgrR As String = "Гранты меньше 50% полного финансирования"
    Const cWrnNotR As String = "Таблица 1"
    Const cWrnNolR As String = " - накладные расходы меньше 3%"
    Const cWrnNohR As String = " - накладные расходыe больше 10%"
    Const cWrnNoiR As String = ""

    ' Info: 
    Const cInfsR As String = "Примите к сведению:"
    Const cInfMaxR As String = "Превышено максимальное число информационных сообщений"

    ' Part, section and subsection titles
    Const cPart1R As String = "I.^wСводная^wИнформация^wпо^wПроекту"
    Const cPart2R As String = "II.^wПодробная^wИнформация^wпо^wПроекту"
    ''' <summary>
    ''' Same text as cPart2R, so in Russian both Part II constants stand for the same title.
    ''' </summary>
    Const cPart2aR As String = "II.^wПодробная^wИнформация^wпо^wПроекту"
    Const cTitleR As String = "1.^wНазвание^wпроекта"
    Const cPMR As String = "2.^wРуководитель^wпроекта"
    Const cInstsR As String = "3.^wИнституты-Участники"
    Const cInstLeadR As String = "3.1.^wГоловной^wИнститут"
    Const cInstOthR As String = "3.2.^wДругие^wИнституты-Участники"
    Const cCpsR As String = "4.^wЗарубежные^wКоллабораторы/Партнеры"
    Const cColsR As String = "4.1.^wКоллабораторы"
    Const cPtnsR As String = "4.2.^wПартнеры"
    Const cDurR As String = "5.^wПродолжительность^wпроекта"
    Const cLoqR As String = "6.^wМесто осуществления^wпроекта^wи^wоборудование"
    Const cIntroR As String = "1.^wВведение^wи^wобзор"
    Const cResR As String = "2.^wОжидаемые^wрезультаты^wи^wих^wприменение"
    Const cGoalsR As String = "3.^wРеализация^wцелей^wи^wзадач^wМНТЦ"
    Const cScopeR As String = "4.^wОбъем^wдеятельности"
    Const cRoleR As String = "5.^wРоль^wзарубежных^wКоллабораторов/Партнеров"
    Const cMethR As String = "6.^wТехнический^wподход^wи^wметодология"
    Const cTechR As String = "7.^wТехнический^wкалендарный^wплан"
    Const cPersR As String = "8.^wУчастие^wперсонала"
    Const cPersIndR As String = "8.1.^wИндивидуальные^wучастники"
    Const cPersOrgR As String = "8.2.^wОрганизационная^wструктура^wпроекта"
    Const cExpR As String = "9.^wФинансовая^wинформация"
    Const cEqmR As String = "10.^wМатериалы^wи^wоборудование"
    ''' <summary>
    ''' A second word order of the section 10 title: materials first in cEqmR, equipment first here.
    ''' Only the Russian side has a non-empty alternate; the English branch of init_const sets cEqma
    ''' to an empty string.
    ''' </summary>
    Const cEqmaR As String = "10.^wОборудование^wи^wматериалы"
    Const cEquR As String = "10.1.^wПотребности^wв^wоборудовании"
    Const cMatR As String = "10.2.^wПотребности^wв^wматериалах"
    Const cItemsR As String = "10.3.^wОборудование^wи^wматериалы,^wтребующие^wособого^wрассмотрения"
    Const cOdcR As String = "10.4.^wПрочие^wпрямые^wрасходы"

    ' Errors in technical schedule
    Const cTechSubtaskR As String = "Подзадача "
    Const cTechDaysR As String = "Трудозатраты (чел.*дн.)"
    Const cTechTotalR As String = "ИТОГО"
    ''' <summary>
    ''' Unlike cErrTecE, this text ends with the word for row and a space, so a row number follows
    ''' rather than a subtask name.
    ''' </summary>
    Const cErrTecR As String = "Технический календарный план: нет полного числа человеко-дней для подзадачи, строка "

    ' Errors in personnel
    Const cPersCat1R As String = "категория i (оружейные ученые и специалисты)"
    Const cPersCat2R As String = "категория ii (другие ученые и специалисты)"
    Const cPersCat3R As String = "категория iii (вспомогательный персонал)"
    Const cPersCat3xR As String = "категория iii (вспомогательный персонал)"
    Const cPersCat4R As String = "категория iv (персонал с долей участия менее 10%)"
    Const cPersCat4xR As String = "категория iv (персонал, затрачивающий менее 22 дней в год на работы по проекту)"
    Const cPersRniR As String = "Noninteger daily rate: "
    Const cPersRlR As String = "Daily rate below $10 : "
    Const cPersRhR As String = "Daily rate higher than $35 : "
    Const cPersDhR As String = "Total days exceed 250 per year: "
    Const cPers4hR As String = "Days in Category IV above 10% of total project effort: "

    ' Errors in funding
    Const cExpTblR As String = "ТАБЛИЦА^w1"
    Const cExpAllR As String = "Полная^wсметная^wстоимость^wпроекта"
    Const cExpLeadR As String = "Смета^wплановых^wзатрат^wГоловного^wИнститута"
    Const cExpInstR As String = "Смета^wплановых^wзатрат^wИнститута-Участника^w"
    Const cExp4hR As String = "Гранты по Категории IV превышают 10% от полной суммы грантов: "
    Const cExpThR As String = "Расходы на командировки превышают 10% от полной стоимости проекта."

    ' Errors in equipment and materials
    Const cEquTbkR As String = "ТАБЛИЦА 2"
    Const cEquTbrR As String = "ТАБЛИЦА 2-1"
    Const cEquhR As String = "СПИСОК ОБОРУДОВАНИЯ"
    Const cMatTbkR As String = "ТАБЛИЦА 3"
    Const cMatTbrR As String = "ТАБЛИЦА 3-1"
    Const cMathR As String = "СПИСОК МАТЕРИАЛОВ"
    Const cMathsR As String = "СПИСОК МАТЕРИАЛОВ"
    Const cEmhR As String = "Проект #"
    Const cEqukxR As String = "Оборудование, предоставляемое Центром натурой [ X ]"
    Const cEqurbR As String = "Оборудование, закупаемое Исполнителем [ ]"
    Const cEqukbR As String = "Оборудование, предоставляемое Центром натурой [ ]"
    Const cEqurxR As String = "Оборудование, закупаемое Исполнителем [ X ]"
    Const cMatkxR As String = "Материалы, предоставляемые Центром натурой [ X ]"
    Const cMatrbR As String = "Материалы, закупаемые Исполнителем [ ]"
    Const cMatkbR As String = "Материалы, предоставляемые Центром натурой [ ]"
    Const cMatrxR As String = "Материалы, закупаемые Исполнителем [ X ]"
    Const cEqTotalR As String = "Общая оценочная стоимость:"
    Const cEqSubtotalR As String = "Оценочная стоимость:"
    Const cEquInxR As String = " - ожидалось название института"
    Const cEquSingleR As String = "ДАННЫЕ ОБ ЕДИНИЦЕ ЗАКУПАЕМОГО ОБОРУДОВАНИЯ/МАТЕРИАЛОВ"

    ' Errors in other direct costs
    Const cOdcTbkR As String = "ТАБЛИЦА 4"
    Const cOdcTbrR As String = "ТАБЛИЦА 4-1"
    Const cOdchR As String = "ПРОЧИЕ ПРЯМЫЕ РАСХОДЫ"
    Const cOdckxR As String = "Оплачивается Центром [ X ]"
    Const cOdcrbR As String = "Оплачивается Исполнителем [ ]"
    Const cOdckbR As String = "Оплачивается Центром [ ]"
    Const cOdcrxR As String = "Оплачивается Исполнителем [ X ]"

    ''' <summary>
    ''' Selects the message language. r = True copies the R constants into the public variables, and
    ''' r = False copies the E constants. The two branches mirror each other group by group, so a
    ''' second call switches the whole set at once. Strings that earlier code has already copied out
    ''' of these variables keep the old language. hdr and kwd are not touched here; they hold both
    ''' languages side by side.
    ''' </summary>
    Public Sub init_const(ByVal r As Boolean)
        ' Writes a progress line through log.println before any text is assigned.
        log.println("Initializing constants...")
        ' True means Russian, which matches index 1 in hdr and kwd. False gives English, index 0.
        If r Then
            cLead = cLeadR
            cInst = cInstR
            cRec = cRecR
            cTask = cTaskR
            cCat = cCatR
            cNone = cNoneR
            cErrh = cErrhR
            cNoFile = cNoFileR
            cNoErr = cNoErrR
            cNoWrn = cNoWrnR
            cFin = cFinR
            cErrNo = cErrNoR
            cWrnNo = cWrnNoR
            cAbort = cAbortR
            cErrUn = cErrUnR
            cErrs = cErrsR

            ' Errors: 
            cErrMax = cErrMaxR
            cErrSc = cErrScR
            cErrSecs = cErrSecsR
            cErr = cErrR
            cErrPt = cErrPtR
            cErrSec = cErrSecR
            cErrSub = cErrSubR
            cErrTbl = cErrTblR
            cErrTbs = cErrTbsR
            cErrTbx = cErrTbxR
            cErrBad = cErrBadR
            cErrSum = cErrSumR
            cErrClms = cErrClmsR
            cErrRows = cErrRowsR
            ' cErrTot receives cErrTR, the 'last row is not totals' text. cErrTotER goes to
            ' cErrTotE a few lines below.
            cErrTot = cErrTR
            cErrPer = cErrPerR
            cErrCat = cErrCatR
            cErrTbn = cErrTbnR
            cErrTbh = cErrTbhR
            cErrQtrs = cErrQtrsR
            cErrHdr = cErrHdrR
            cErrRow = cErrRowR
            cErrInn = cErrInnR
            cErrNoi = cErrNoiR
            cErrItex = cErrItexR
            cErrTotE = cErrTotER
            cErrToti = cErrTotiR
            cErrItmm = cErrItmmR
            cErrItmp = cErrItmpR
            cErrDnf = cErrDnfR
            cErrDur = cErrDurR
            cErrFn = cErrFnR
            cErrTwh = cErrTwhR
            cErrUxl = cErrUxlR
            cErrPch = cErrPchR
            cErrPcx = cErrPcxR
            cErrPca = cErrPcaR
            cErrPcn = cErrPcnR

            cErrXmd = cErrXmdR
            cErrXgrc = cErrXgrcR
            cErrXgr = cErrXgrR
            cErrXgrt = cErrXgrtR
            cErrXgrd = cErrXgrdR
            cErrFt = cErrFtR
            cErrFs = cErrFsR
            cErrFs1g = cErrFs1gR
            cErrFs2g = cErrFs2gR
            cErrFs3g = cErrFs3gR
            cErrFs4g = cErrFs4gR
            cErrFsEc = cErrFsEcR
            cErrFsEn = cErrFsEnR
            cErrFsMt = cErrFsMtR
            cErrFsBf = cErrFsBfR
            cErrFsTe = cErrFsTeR
            cErrFsCom = cErrFsComR
            cErrFsSub = cErrFsSubR
            cErrFsLog = cErrFsLogR
            cErrFsOdc = cErrFsOdcR
            cErrFsTc = cErrFsTcR
            cErrFsTn = cErrFsTnR
            cErrEmx = cErrEmxR
            cErrEcx = cErrEcxR
            cErrQ12 = cErrQ12R
            cErrYr = cErrYrR
            cErrEmq = cErrEmqR
            cErrEmm = cErrEmmR
            cErrXo = cErrXoR
            cErrXop = cErrXopR

            ' Warnings: 
            cWrns = cWrnsR
            cWrnMax = cWrnMaxR
            cWrnCat = cWrnCatR
            cWrnIn = cWrnInR
            cWrnEqu = cWrnEquR
            cWrnEqk = cWrnEqkR
            cWrnEqr = cWrnEqrR
            cWrnMat = cWrnMatR
            cWrnMtk = cWrnMtkR
            cWrnMtr = cWrnMtrR
            cWrnOdc = cWrnOdcR
            cWrnOdk = cWrnOdkR
            cWrnOdr = cWrnOdrR
            cWrnNgr = cWrnNgrR
            cWrnNot = cWrnNotR
            cWrnNol = cWrnNolR
            cWrnNoh = cWrnNohR
            cWrnNoi = cWrnNoiR

            ' Info: 
            cInfs = cInfsR
            cInfMax = cInfMaxR

            ' Part, section and subsection titles
            cPart1 = cPart1R
            cPart2 = cPart2R
            cPart2a = cPart2aR
            cTitle = cTitleR
            cPM = cPMR
            cInsts = cInstsR
            cInstLead = cInstLeadR
            cInstOth = cInstOthR
            cCps = cCpsR
            cCols = cColsR
            cPtns = cPtnsR
            cDur = cDurR
            cLoq = cLoqR
            cIntro = cIntroR
            cRes = cResR
            cGoals = cGoalsR
            cScope = cScopeR
            cRole = cRoleR
            cMeth = cMethR
            cTech = cTechR
            cPers = cPersR
            cPersInd = cPersIndR
            cPersOrg = cPersOrgR
            cExp = cExpR
            cEqm = cEqmR
            ' Russian has a second title order for section 10, so cEqma gets real text here. In
            ' the English branch the same variable is set to an empty string.
            cEqma = cEqmaR
            cEqu = cEquR
            cMat = cMatR
            cItems = cItemsR
            cOdc = cOdcR

            ' Errors in technical schedule
            cTechSubtask = cTechSubtaskR
            cTechDays = cTechDaysR
            cTechTotal = cTechTotalR
            cErrTec = cErrTecR

            cPersCat1 = cPersCat1R
            cPersCat2 = cPersCat2R
            cPersCat3 = cPersCat3R
            cPersCat3x = cPersCat3xR
            cPersCat4 = cPersCat4R
            cPersCat4x = cPersCat4xR
            cPersRni = cPersRniR
            cPersRl = cPersRlR
            cPersRh = cPersRhR
            cPersDh = cPersDhR
            cPers4h = cPers4hR

            cExpTbl = cExpTblR
            cExpAll = cExpAllR
            cExpLead = cExpLeadR
            cExpInst = cExpInstR
            cExp4h = cExp4hR
            cExpTh = cExpThR

            ' Errors in equipment and materials
            cEquTbk = cEquTbkR
            cEquTbr = cEquTbrR
            cEquh = cEquhR
            cMatTbk = cMatTbkR
            cMatTbr = cMatTbrR
            cMath = cMathR
            cMaths = cMathsR
            cEmh = cEmhR
            cEqukx = cEqukxR
            cEqurb = cEqurbR
            cEqukb = cEqukbR
            cEqurx = cEqurxR
            cMatkx = cMatkxR
            cMatrb = cMatrbR
            cMatkb = cMatkbR
            cMatrx = cMatrxR
            cEqTotal = cEqTotalR
            cEqSubtotal = cEqSubtotalR
            cEquInx = cEquInxR
            cEquSingle = cEquSingleR

            ' Errors in other direct costs
            cOdcTbk = cOdcTbkR
            cOdcTbr = cOdcTbrR
            cOdch = cOdchR
            cOdckx = cOdckxR
            cOdcrb = cOdcrbR
            cOdckb = cOdckbR
            cOdcrx = cOdcrxR
        Else
            ' The English branch assigns the same variables in the same group order as the Russian
            ' branch above.
            cLead = cLeadE
            cInst = cInstE
            cRec = cRecE
            cTask = cTaskE
            cCat = cCatE
            cNone = cNoneE
            cErrh = cErrhE
            cNoFile = cNoFileE
            cNoErr = cNoErrE
            cNoWrn = cNoWrnE
            cFin = cFinE
            cErrNo = cErrNoE
            cWrnNo = cWrnNoE
            cAbort = cAbortE
            cErrUn = cErrUnE
            cErrs = cErrsE

            ' Errors: 
            cErrMax = cErrMaxE
            cErrSc = cErrScE
            cErrSecs = cErrSecsE
            cErr = cErrE
            cErrPt = cErrPtE
            cErrSec = cErrSecE
            cErrSub = cErrSubE
            cErrTbl = cErrTblE
            cErrTbs = cErrTbsE
            cErrTbx = cErrTbxE
            cErrBad = cErrBadE
            cErrSum = cErrSumE
            cErrClms = cErrClmsE
            cErrRows = cErrRowsE
            cErrTot = cErrTE
            cErrPer = cErrPerE
            cErrCat = cErrCatE
            cErrTbn = cErrTbnE
            cErrTbh = cErrTbhE
            cErrQtrs = cErrQtrsE
            cErrHdr = cErrHdrE
            cErrRow = cErrRowE
            cErrInn = cErrInnE
            cErrNoi = cErrNoiE
            cErrItex = cErrItexE
            cErrTotE = cErrTotEE
            cErrToti = cErrTotiE
            cErrItmm = cErrItmmE
            cErrItmp = cErrItmpE
            cErrDnf = cErrDnfE
            cErrDur = cErrDurE
            cErrFn = cErrFnE
            cErrTwh = cErrTwhE
            cErrUxl = cErrUxlE
            cErrPch = cErrPchE
            cErrPcx = cErrPcxE
            cErrPca = cErrPcaE
            cErrPcn = cErrPcnE

            cErrXmd = cErrXmdE
            ' The English category fragment is taken from cCatE. Its text, 'Category ', is the
            ' same as cErrXgrcE, so the composed grant message reads the same either way.
            cErrXgrc = cCatE
            cErrXgr = cErrXgrE
            cErrXgrt = cErrXgrtE
            cErrXgrd = cErrXgrdE
            cErrFt = cErrFtE
            cErrFs = cErrFsE
            cErrFs1g = cErrFs1gE
            cErrFs2g = cErrFs2gE
            cErrFs3g = cErrFs3gE
            cErrFs4g = cErrFs4gE
            cErrFsEc = cErrFsEcE
            cErrFsEn = cErrFsEnE
            cErrFsMt = cErrFsMtE
            cErrFsBf = cErrFsBfE
            cErrFsTe = cErrFsTeE
            cErrFsCom = cErrFsComE
            cErrFsSub = cErrFsSubE
            cErrFsLog = cErrFsLogE
            cErrFsOdc = cErrFsOdcE
            cErrFsTc = cErrFsTcE
            cErrFsTn = cErrFsTnE
            cErrEmx = cErrEmxE
            cErrEcx = cErrEcxE
            cErrQ12 = cErrQ12E
            cErrYr = cErrYrE
            cErrEmq = cErrEmqE
            cErrEmm = cErrEmmE
            cErrXo = cErrXoE
            cErrXop = cErrXopE

            ' Warnings: 
            cWrns = cWrnsE
            cWrnMax = cWrnMaxE
            cWrnCat = cWrnCatE
            cWrnIn = cWrnInE
            cWrnEqu = cWrnEquE
            cWrnEqk = cWrnEqkE
            cWrnEqr = cWrnEqrE
            cWrnMat = cWrnMatE
            cWrnMtk = cWrnMtkE
            cWrnMtr = cWrnMtrE
            cWrnOdc = cWrnOdcE
            cWrnOdk = cWrnOdkE
            cWrnOdr = cWrnOdrE
            cWrnNgr = cWrnNgrE
            cWrnNot = cWrnNotE
            cWrnNol = cWrnNolE
            cWrnNoh = cWrnNohE
            cWrnNoi = cWrnNoiE

            ' Info: 
            cInfs = cInfsE
            cInfMax = cInfMaxE

            ' Part, section and subsection titles
            cPart1 = cPart1E
            cPart2 = cPart2E
            cPart2a = cPart2aE
            cTitle = cTitleE
            cPM = cPME
            cInsts = cInstsE
            cInstLead = cInstLeadE
            cInstOth = cInstOthE
            cCps = cCpsE
            cCols = cColsE
            cPtns = cPtnsE
            cDur = cDurE
            cLoq = cLoqE
            cIntro = cIntroE
            cRes = cResE
            cGoals = cGoalsE
            cScope = cScopeE
            cRole = cRoleE
            cMeth = cMethE
            cTech = cTechE
            cPers = cPersE
            cPersInd = cPersIndE
            cPersOrg = cPersOrgE
            cExp = cExpE
            cEqm = cEqmE
            ' English has no alternate section 10 title, so cEqma is set to an empty string here
            ' rather than left as Nothing.
            cEqma = ""
            cEqu = cEquE
            cMat = cMatE
            cItems = cItemsE
            cOdc = cOdcE

            ' Errors in technical schedule
            cTechSubtask = cTechSubtaskE
            cTechDays = cTechDaysE
            cTechTotal = cTechTotalE
            cErrTec = cErrTecE

            cPersCat1 = cPersCat1E
            cPersCat2 = cPersCat2E
            cPersCat3 = cPersCat3E
            cPersCat3x = cPersCat3xE
            cPersCat4 = cPersCat4E
            cPersCat4x = cPersCat4xE
            cPersRni = cPersRniE
            cPersRl = cPersRlE
            cPersRh = cPersRhE
            cPersDh = cPersDhE
            cPers4h = cPers4hE

            cExpTbl = cExpTblE
            cExpAll = cExpAllE
            cExpLead = cExpLeadE
            cExpInst = cExpInstE
            cExp4h = cExp4hE
            cExpTh = cExpThE

            ' Errors in equipment and materials
            cEquTbk = cEquTbkE
            cEquTbr = cEquTbrE
            cEquh = cEquhE
            cMatTbk = cMatTbkE
            cMatTbr = cMatTbrE
            cMath = cMathE
            cMaths = cMathsE
            cEmh = cEmhE
            cEqukx = cEqukxE
            cEqurb = cEqurbE
            cEqukb = cEqukbE
            cEqurx = cEqurxE
            cMatkx = cMatkxE
            cMatrb = cMatrbE
            cMatkb = cMatkbE
            cMatrx = cMatrxE
            cEqTotal = cEqTotalE
            cEqSubtotal = cEqSubtotalE
            cEquInx = cEquInxE
            cEquSingle = cEquSingleE

            ' Errors in other direct costs
            cOdcTbk = cOdcTbkE
            cOdcTbr = cOdcTbrE
            cOdch = cOdchE
            cOdckx = cOdckxE
            cOdcrb = cOdcrbE
            cOdckb = cOdckbE
            cOdcrx = cOdcrxE
        End If
    End Sub

    ''' <summary>
    ''' Fills both rows of hdr for every h_ number: English in row 0, Russian in row 1, written with
    ''' ordinary spaces between words. It reads only literals and private constants, never the
    ''' public c* variables, so its result is the same whether init_const has run or not, and in
    ''' either language. Calling it again simply rewrites the same values.
    ''' </summary>
    Public Sub init_const_sec()

        'Headers
        ' ANNEX 1 WORK PLAN
        hdr(0, h_a1) = "ANNEX I"
        hdr(1, h_a1) = "ПРИЛОЖЕНИЕ I"
        hdr(0, h_wp) = "Work Plan"
        hdr(1, h_wp) = "План Работ"
        hdr(0, h_1) = "I. Summary Project Information"
        hdr(1, h_1) = "I. Сводная Информация по Проекту"
        ' The English Project Title entry uses cTitlexE, the plain-space constant, not the ^w form
        ' cTitleE.
        hdr(0, h_1pt) = cTitlexE
        hdr(1, h_1pt) = "1. Название проекта"
        hdr(0, h_1pm) = "2. Project Manager"
        hdr(1, h_1pm) = "2. Руководитель проекта"
        hdr(0, h_1i) = "3. Participating Institutions"
        hdr(1, h_1i) = "3. Институты-Участники"
        hdr(0, h_1il) = "3.1. Leading Institution"
        hdr(1, h_1il) = "3.1. Головной Институт"
        hdr(0, h_1ip) = "3.2. Other Participating Institutions"
        hdr(1, h_1ip) = "3.2. Другие Институты-Участники"
        hdr(0, h_1f) = "4. Foreign Collaborators/Partners"
        ' These Russian entries reuse the title constants cCpsR, cColsR, cPtnsR, cDurR and cLoqR.
        ' Those constants put ^w between words, so these five slots differ in form from the
        ' plain-space literals around them.
        hdr(1, h_1f) = cCpsR
        hdr(0, h_1fc) = "4.1. Collaborators"
        hdr(1, h_1fc) = cColsR
        hdr(0, h_1fp) = "4.2. Partners"
        hdr(1, h_1fp) = cPtnsR
        hdr(0, h_1dur) = "5. Project Duration"
        hdr(1, h_1dur) = cDurR
        hdr(0, h_1le) = "6. Project Location and Equipment"
        hdr(1, h_1le) = cLoqR
        hdr(0, h_2) = "II. Specific Information"
        hdr(1, h_2) = "II. Подробная Информация по Проекту"
        hdr(0, h_2i) = "1. Introduction and Overview"
        hdr(1, h_2i) = "1. Введение и обзор"
        hdr(0, h_2res) = "2. Expected Results and Their Application"
        hdr(1, h_2res) = "2. Ожидаемые результаты и их применение"
        hdr(0, h_2istc) = "3. Meeting ISTC Goals and Objectives"
        hdr(1, h_2istc) = "3. Реализация целей и задач МНТЦ"
        hdr(0, h_2sc) = "4. Scope of Activities"
        hdr(1, h_2sc) = "4. Объем деятельности"
        hdr(0, h_2f) = "5. Role of Foreign Collaborators/Partners"
        hdr(1, h_2f) = "5. Роль зарубежных Коллабораторов/Партнеров"
        hdr(0, h_2ta) = "6. Technical Approach and Methodology"
        hdr(1, h_2ta) = "6. Технический подход и методология"
        hdr(0, h_2ts) = "7. Technical Schedule"
        hdr(1, h_2ts) = "7. Технический календарный план"
        hdr(0, h_2p) = "8. Personnel Commitments"
        hdr(1, h_2p) = "8. Участие персонала"
        hdr(0, h_2pc) = "8.1. Individual participants"
        hdr(1, h_2pc) = "8.1. Индивидуальные участники"
        hdr(0, h_2pr) = "8.2. Managerial responsibilities"
        hdr(1, h_2pr) = "8.2. Организационная структура проекта"
        hdr(0, h_2fin) = "9. Financial Information"
        hdr(1, h_2fin) = "9. Финансовая информация"
        ' The two section 10 numbers get different English wordings but the same Russian text.
        ' This is the only place where two hdr slots share a value in one row.
        hdr(0, h_2em) = "10. Equipment and Materials Summary"
        hdr(1, h_2em) = "10. Оборудование и материалы"
        hdr(0, h_2me) = "10. Materials and Equipment Summary"
        hdr(1, h_2me) = "10. Оборудование и материалы"
        hdr(0, h_2eq) = "10.1. Equipment Summary"
        hdr(1, h_2eq) = "10.1. Потребности в оборудовании"
        hdr(0, h_2mt) = "10.2. Materials Summary"
        hdr(1, h_2mt) = "10.2. Потребности в материалах"
        hdr(0, h_2sgl) = "10.3. Single Equipment/Materials Items"
        hdr(1, h_2sgl) = "10.3. Оборудование и материалы, требующие особого рассмотрения"
        hdr(0, h_2odc) = "10.4. Other Direct Costs Summary"
        hdr(1, h_2odc) = "10.4. Прочие прямые расходы"

    End Sub

    ''' <summary>
    ''' Fills kwd indexes 0 to 10 in both language rows from literals and private constants. Like
    ''' init_const_sec, it does not depend on whether init_const has run. The trailing comments give
    ''' the Russian meaning of each English entry, and row 1 holds that Russian text.
    ''' </summary>
    Public Sub init_const_kwd()

        ' Row 1 takes cErrUnR, the same Russian text that cErrUn receives when init_const is
        ' called with r = True.
        kwd(0, k_err) = "Unknown error" ' Неизвестная ошибка
        kwd(1, k_err) = cErrUnR
        kwd(0, k_abort) = "Validation terminated" ' Проверка прекращена 
        kwd(1, k_abort) = "Проверка прекращена"
        kwd(0, k_parse) = "Incorrect document format - validation terminated" ' Неправильный формат документа - проверка прекращена 
        kwd(1, k_parse) = "Неправильный формат документа - проверка прекращена"
        ' The English leading-institution label comes from cLeadE. The participant labels are
        ' literals without the trailing space that cInstE and cInstR carry, so in both languages
        ' kwd(, k_pi) is one space shorter than cInst.
        kwd(0, k_li) = cLeadE
        kwd(1, k_li) = cLeadR
        kwd(0, k_pi) = "Participant Institution" ' Институт-Участник
        kwd(1, k_pi) = "Институт-Участник"
        ' The four choice words for k_ins, k_rep, k_skp and k_can occupy indexes 5 to 8, in the
        ' same order in both rows.
        kwd(0, k_ins) = "Insert" ' Вставить заголовок
        kwd(1, k_ins) = "Вставить"
        kwd(0, k_rep) = "Replace" ' Заменить 
        kwd(1, k_rep) = "Заменить"
        kwd(0, k_skp) = "Skip" ' Продолжить 
        kwd(1, k_skp) = "Продолжить"
        kwd(0, k_can) = "Cancel" ' Стоп 
        kwd(1, k_can) = "Стоп"
        kwd(0, k_hd) = "Missing Heading" ' Отсутствет заголовок 
        kwd(1, k_hd) = "Отсутствет заголовок"
        ' The not-set entry is written in lower case in both languages, unlike the capitalised
        ' texts that cNoneE and cNoneR give to cNone.
        kwd(0, k_none) = "none" ' нет
        kwd(1, k_none) = "нет"

    End Sub

End Module
