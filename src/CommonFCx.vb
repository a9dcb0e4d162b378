Module CommonFCx

    '_______________________Constant LOG_______________________________
    Public Const DEBUG_LOG_FILENAME = "FCxDebug.log" 'file name for ALL debug info
    Public Const DATA_LOG_FILENAME = "FCx.csv"       'file name for compact log to load in excell

    '_______________________________________________________________________
    'new FC4,FC5 150929-------------------------------------------
    Public Const VENDOR_ID As UInt16 = 1240
    Public Const PRODUCT_ID_HF As UInt16 = &HFE03     'DLL:hid_open(1240,65027,NULL);
    Public Const PRODUCT_ID_VHF As UInt16 = &HFE04    'DLL:hid_open(1240,65028,NULL);
    Public Const PRODUCT_ID_2CH As UInt16 = &HFE06    'DLL:hid_open(1240,65030,NULL);
    Public Const PRODUCT_ID_SCHOOL As UInt16 = &HFE02 'DLL:hid_open(1240,65026,NULL);
    Public Const PRODUCT_ID_FC4 As UInt16 = &HFE0E    'DLL:hid_open(1240,65038,NULL);
    Public Const PRODUCT_ID_FC5 As UInt16 = &HFE0F    'DLL:hid_open(1240,65039,NULL);

    Public ProductID = New Integer() {PRODUCT_ID_HF, PRODUCT_ID_VHF, PRODUCT_ID_2CH, PRODUCT_ID_FC4, PRODUCT_ID_FC5}  'HID PID
    Public unitID() As String = {"None", "FC3       ", "FC3_VHF", "FC3_2CH   ", "FC3_SCHOOL", "FC4       ", "FC5    "} 'for register name

    '_______________________________________________________________________

    'TYPE OF DEVICE CONNECTED
    Enum FC_Type
        NoBoard = 0
        HF
        VHF
        TWO_CH
        SCHOOL
        FC4
        FC5
    End Enum

    'data correct if FCx_CurrentVer>=FCx_TargetVer
    Public Const CURRENT_SW = "01.01" 'current version supported with FCx SW, decimal point is "."
    Public versionFW As String = "--.--"
    Public descrFW As String = ""
    Public eventNr As Int16

    Public FC_Desc = {"NoBoard", "HF", "VHF", "2CH", "FC3_SCHOOL", "FC4", "FC5"}
    Public FC_BufferOffset = {0, 0, 0, 0, 0, 2, 2}    'add a counter at the beginning of output array from hid

    Public Function GetCMDTable() As Hashtable
        Dim retVal As New Hashtable()
        retVal.Add(":12", "CMD_READDATA")
        retVal.Add(":20", "CMD_DEBUG")
        retVal.Add(":22", "CMD_CHANGECH")
        retVal.Add(":23", "CMD_CHANGEVOLT")
        retVal.Add(":30", "CMD_READ_GATETIMEADJ")
        retVal.Add(CMD_SendGateTimeAdj, "CMD_SEND_GATETIMEADJ")
        retVal.Add(":32", "CMD_READ_FREQOFFSET")
        retVal.Add(CMD_SendFreqOffset, "CMD_SEND_FREQOFFSET")
        retVal.Add(":34", "CMD_READ_FREQAUTORANGE")
        retVal.Add(CMD_SendFreqAutorange, "CMD_SEND_FREQAUTORANGE")
        retVal.Add(CMD_ReadOffsetTable, "CMD_READ_OFFSETTABLE")
        retVal.Add(CMD_SendOffsetTable, "CMD_SEND_OFFSETTABLE")
        retVal.Add(":90", "CMD_RESETPIC")
        retVal.Add(":98", "CMD_ALIVE")
        retVal.Add(":99", "CMD_ID")
        Return retVal
    End Function

    '----------------------------------------------------------------------------
    '            P I C   C O M M A N D S
    'each command is a string and must be terminated by CR (extract from picList)
    '----------------------------------------------------------------------------
    Public Const CMD_SYNC As String = ":" & vbCr  'a CR must precede every command 
    Public Const CMD_ReadData As String = ":12" & vbCr
    Public Const CMD_Debug As String = ":20" & vbCr
    Public Const CMD_ChangeChannel As String = ":22" & vbCr
    Public Const CMD_ChangeVolt As String = ":23" & vbCr
    Public Const CMD_ReadGateTimeAdj As String = ":30" & vbCr
    Public Const CMD_SendGateTimeAdj As String = ":31" 'string longer, send with cr
    Public Const CMD_ReadFreqOffset As String = ":32" & vbCr
    Public Const CMD_SendFreqOffset As String = ":33"
    Public Const CMD_ReadFreqAutorange As String = ":34" & vbCr
    Public Const CMD_SendFreqAutorange As String = ":35"
    Public Const CMD_ReadOffsetTable As String = ":36"
    Public Const CMD_SendOffsetTable As String = ":37"
    Public Const CMD_ALIVE As String = ":98" & vbCr
    Public Const CMD_ID As String = ":99" & vbCr
    Public Const CMD_RESETPIC As String = ":90" & vbCr
    '-----------------------------------------------------------------------------

    Public Sub restartApplication()
        Dim ExeName As String = IO.Path.GetFileName(Application.ExecutablePath)
        Dim temp As Integer
        MsgBox(ExeName & " now restarts.", MsgBoxStyle.Information, frmConnectCounter.boardDesc)
        frmMain.Close() 'close also frmInterface and frmConnectCounter (if unloadtag=0)
        For temp = 0 To 50
            Application.DoEvents() 'in order to prevent thread while exit application
            System.Threading.Thread.Sleep(1)
        Next
        Application.Restart()
        Beep()
        End
    End Sub

End Module
