Module PC_Consts
   Public Const HM_PROJECT_NAME As String = "WeldaRio Contact USB Reader"

   ''' <summary>
   ''' Only the vendor ID and the product ID have their MATCH_ flag set to True; the other four
   ''' identity flags are False.
   ''' </summary>
   Public Const MY_VID As Integer = &H4D8
   Public Const MATCH_MY_VID As Boolean = True

   Public Const MY_PID As Integer = &HFECC
   Public Const MATCH_MY_PID As Boolean = True

   Public Const MY_MFR As String = "WeldaRio, Inc."
   Public Const MATCH_MY_MFR As Boolean = False

   Public Const MY_PROD As String = "WeldaRio Contact USB Reader"
   Public Const MATCH_MY_PROD As Boolean = False

   Public Const MY_VER As Integer = 1
   Public Const MATCH_MY_VER As Boolean = False

   Public Const MY_SER As String = ""
   Public Const MATCH_MY_SER As Boolean = False

   ''' <summary>
   ''' Label limits differ by reader kind: 16 for contact and 255 for wireless.
   ''' </summary>
   Public Const MaxLabelsConstContact As Integer = 16
   Public Const MaxLabelsConstWireless As Integer = 255
   Public Const BlockSizeConst As Integer = 62

   Public Const MaxDataBlockConst As Integer = 128
   Public Const VersionOneHeaderSizeConst As Integer = 100
   Public Const VersionTwoHeaderSizeConst As Integer = 128

   ''' <summary>
   ''' BlockSizeConst plus two: the block id and label checksum that follow each block's data.
   ''' </summary>
   Public Const RawBlockSizeConst As Integer = 64
End Module
