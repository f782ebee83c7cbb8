Friend Module PC_Consts

    Public Const HM_PROJECT_NAME As String = "WeldaRio Contact USB Reader"

    Public Const MY_VID As Integer = &H4D8
    ''' <summary>
    ''' Only the vendor ID and product ID have their MATCH_ flag set to True; the maker, product
    ''' name, version and serial flags below are all False.
    ''' </summary>
    Public Const MATCH_MY_VID As Boolean = True
    Public Const MY_PID As Integer = &HFECC
    Public Const MATCH_MY_PID As Boolean = True
    Public Const MY_MFR As String = "WeldaRio, Inc."
    Public Const MATCH_MY_MFR As Boolean = False
    ''' <summary>
    ''' MY_PROD reuses HM_PROJECT_NAME, so the two names always stay the same.
    ''' </summary>
    Public Const MY_PROD As String = HM_PROJECT_NAME
    Public Const MATCH_MY_PROD As Boolean = False
    Public Const MY_VER As Integer = 1
    Public Const MATCH_MY_VER As Boolean = False
    Public Const MY_SER As String = ""
    Public Const MATCH_MY_SER As Boolean = False

    Public Const MaxLabelsConstContact As Integer = 16
    Public Const MaxLabelsConstWireless As Integer = 255
    Public Const BlockSizeConst As Integer = 62
    Public Const MaxDataBlockConst As Integer = 128
    Public Const VersionOneHeaderSizeConst As Integer = 100 ' I need more logging space in that first block
    Public Const VersionTwoHeaderSizeConst As Integer = 128
    ''' <summary>
    ''' This is BlockSizeConst plus two: GetRawData appends a block id and a label checksum to each
    ''' 62-byte block when checksums are on.
    ''' </summary>
    Public Const RawBlockSizeConst As Integer = 64

End Module
