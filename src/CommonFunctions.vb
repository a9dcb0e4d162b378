Imports System.IO
Imports System.Drawing.Drawing2D
Imports System.Text

''' <summary>
''' Shared helpers for the counter program: Win32 declarations for timing, locale and HTML Help,
''' plus constants for timeouts, retries and number formats. It also holds conversions between dB,
''' SWR and impedance text, and helpers that fit text to the user's decimal separator. Replies from
''' the board are decoded by BufferToMsg, which expects a leading counter byte and a CR terminator.
''' writeDebugFlag turns one interfaceStatus flag into a ten-character digit string and sends it
''' through frmConnectCounter.sendCMD. The two image helpers build a new bitmap that the caller
''' owns.
''' </summary>
Module CommonFunctions

    'http://www.pinvoke.net/default.aspx/kernel32.gettickcount   'find on Google
    Public Declare Function GetTickCount Lib "kernel32.dll" () As Integer

    Public Declare Sub Sleep Lib "kernel32" (ByVal dwMiliseconds As Int32)

    Public Declare Function QueryPerformanceCounter Lib "kernel32" (ByRef X As Long) As Boolean

    Public Declare Function QueryPerformanceFrequency Lib "kernel32" (ByRef X As Long) As Boolean

    'locale setting
    'https://msdn.microsoft.com/en-us/library/office/aa211788(v=office.11).aspx

    Private Declare Function GetLocaleInfo Lib "kernel32" Alias _
        "GetLocaleInfoA" (ByVal Locale As Integer, ByVal LCType As Integer, _
            ByVal lpLCData As String, ByVal cchData As Integer) As Integer

    Const LOCALE_USER_DEFAULT = &H400
    Const LOCALE_SDECIMAL = &HE
    Const LOCALE_STHOUSAND = &HF


    '-------------------------
    'que tal es el enlace

    Public flagAliveMsg As Boolean = False
    Public TX_TIME As Integer = 0

    Public fondoScalaVolt As Single = 2.5

    Public Const HH_DISPLAY_TOPIC = &H0
    Public Const HH_DISPLAY_TOC = &H1
    Public Const HH_DISPLAY_INDEX = &H2
    Public Const HH_DISPLAY_SEARCH = &H3
    Public Const HH_HELP_CONTEXT = &HF
    Public Const HH_CLOSE_ALL = &H12

    Public Declare Function HtmlHelp Lib "hhctrl.ocx" Alias "HtmlHelpA" (ByVal hwnd As Integer, _
    ByVal lpHelpFile As String, ByVal wCommand As Integer, ByVal dwData As String) _
    As Integer

    Public Declare Function ReleaseCapture Lib "user32" () As Integer

    'use to read command line
    '(CommandLineArgs(0) is the first argument AFTER the executable file)
    Public CommandLineArgs As ObjectModel.ReadOnlyCollection(Of String)


    '----------------Constant------------------------------------------'
    Public Const RETRY_MAX As Integer = 3 'max number of retry when no answer from serial port
    Public Const DATA_COLLECT As Integer = 500 'data collect delay for pic (18M09 change from 150!!!! better use checksum)
    Public Const CMD_DELAY_TIME As Integer = 25 'Delay between command 
    Public Const RTX_DEFAULT_TIMEOUT As Integer = 1500
    Public Const RTX_BACKGROUND_TIMEOUT As Integer = 5000  'timeout when read command from background Timer
    Public Const RX_BACKGROUND_TIMEOUT As Integer = 5000  'timeout when only reading data in background Timer

    Public vRef As Double = 2.5
    ''' <summary>
    ''' Matches vRef divided by maxCampioniVolt (2.5 / 1023), but it is a separate value, so
    ''' changing either of those does not update it.
    ''' </summary>
    Public ADCstep As Double = 0.00244379
    Public maxCampioniVolt As Int16 = 1023

    '-----------------------------opzioni calibrazione----------------
    Public Const SEPARATOR As String = ";"

    Public Const HFMaxAUTO_DEFAULT As Integer = 55000
    Public Const HFMinAUTO_DEFAULT As Integer = 100
    Public Const VHFMinAUTO_DEFAULT As Integer = 50000

    '-----------------------------------------------------------------
    'number of retry in case of tx/rx error
    Public Const maxRetry As Short = 3

    '_______________________Variables General__________________________
    Public Enum interfaceStatus
        ''' <summary>
        ''' Used by writeDebugFlag as a 1-based character position in the flag string, so a value
        ''' above 10 would fall outside that string.
        ''' </summary>
        flagLCD = 1 'bits for Debug
    End Enum

    Public Enum onLineStatus 'onLineStatus.offLine=0 ecc..
        offLine = 0     'language disabled
        inProgress = 1   'language disabled 
        onLine = 2        'language disabled
        onLineLogging = 3 'language disabled
        onHold = 4       'language disabled
        wait = 5          'language disabled
    End Enum


    '_______________________Variables Strings__________________________
    '----------------------------------------------------------------------
    Public Const format_dB As String = "#0.0"    'invariato
    Public Const format_dB2 As String = "#0.00"    'invariato
    Public Const format_V As String = "#0.00"
    Public Const format_mV3 As String = "#0.000"
    Public Const format_mV2 As String = "#0.00"
    Public Const format_mV4 As String = "#0.0000"
    Public Const format_mV6 As String = "#0.000000"

    ''' <summary>
    ''' Commas are group placeholders filled with the culture's thousands separator, e.g. 14074000
    ''' gives "14,074,000" under an English culture.
    ''' </summary>
    Public Const format_freq As String = "###,###,##0"
    Public Const format_freq2 As String = "###,###,#0 "
    Public Const format_freq3 As String = "###,###,#  "

    Public Const format_Swr As String = "#0.00"

    Public Const format_time As String = "#0.0"

    Sub writeDebugFlag(ByVal flagNumber As interfaceStatus, ByVal value As Boolean)
        Dim commandString As String
        commandString = "0000000000"

        ' Overwrites the character at position flagNumber with "1" or "0". For example, flagLCD
        ' set to True gives "1000000000", which is sent after CMD_Debug and closed with a CR.
        Mid(commandString, flagNumber, 1) = Convert.ToUInt16(value)
        frmConnectCounter.sendCMD(CMD_Debug & commandString & vbCr)
    End Sub

    ''' <summary>
    ''' Treats dB as a negative return loss: 10^(dB/20) is the reflection magnitude. For example,
    ''' -20 dB gives 0.1, and (1.1)/(0.9) gives "1.22".
    ''' </summary>
    Function dBtoSwr(ByVal dB As Single) As String
        Dim temp As Double

        ' At 0 dB or above the magnitude reaches 1, so the denominator would be zero or negative.
        If dB >= 0 Then Return "Inf"

        temp = 10 ^ (dB / 20)
        Return Format((1 + temp) / (1 - temp), format_Swr)
    End Function

    Function SwrToDb(ByVal swr As Single) As String
        Dim coefR As Single

        ' Takes the reflection magnitude from SWR. For example, SWR 2 gives -1/3, and
        ' 20*log10(1/3) is shown as "-9.5".
        coefR = (1 - swr) / (1 + swr)
        SwrToDb = Format(20 * Math.Log10(Math.Abs(coefR)), format_dB)
    End Function

    Function SwrToZ(ByVal swr As Single) As String
        ' Scales the SWR by 50 and prints it with one decimal, e.g. 1.5 gives "75.0".
        SwrToZ = Format(50 * swr, format_dB)
    End Function

    ''' <summary>
    ''' Returns the program's folder under the common application data folder, creating it when
    ''' missing. If the check or creation throws, "C:" is returned instead.
    ''' </summary>
    Function getdataDir() As String
        Dim appDataDir As String = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & "\BrareVik"

        Dim myPath As New System.IO.DirectoryInfo(appDataDir)
        Try
            If myPath.Exists Then
                Return appDataDir
            Else
                myPath.Create()
            End If
        Catch
            appDataDir = "C:"
        End Try
        Return appDataDir
    End Function

    ''' <summary>
    ''' Rounds up to the next multiple of 10, and exact multiples stay unchanged. For example, 23
    ''' gives 2.3, then Int 2, then 3, so the result is 30. For -23, Int(-2.3) is -3, so the result
    ''' is -20.
    ''' </summary>
    Function Arrotonda10(ByVal Valore As Double) As Double
        Dim temp As Double

        temp = Valore / 10
        If Int(temp) = temp Then
            Arrotonda10 = Valore
        Else
            temp = Int(temp) + 1
            Arrotonda10 = temp * 10
        End If
    End Function

    Public Function Dec2BCD(ByRef N10 As Integer)
        ' Packs tens into the high nibble and units into the low nibble, e.g. 42 gives 4*16+2 =
        ' 66. Only 0 to 99 yields valid BCD.
        Dec2BCD = Chr((N10 - N10 Mod 10) / 10 * 16 + N10 Mod 10)
    End Function

    Function ThousandSeparator() As String
        Dim lRetVal As Integer
        Dim sSepar As String

        ' Pre-fills ten characters so the API has a buffer to write into. If the call fails it
        ' returns 0, and Math.Max then yields an empty string.
        sSepar = New String("a", 10)
        lRetVal = GetLocaleInfo(LOCALE_USER_DEFAULT, LOCALE_STHOUSAND, sSepar, 10)
        ' The count includes the terminating null character.
        ThousandSeparator = Left(sSepar, Math.Max(lRetVal - 1, 0))
    End Function

    Function decimalSeparator() As String
        ' Formats 0.5 with the current culture, so the second character is the decimal separator,
        ' as in "0.5" or "0,5".
        decimalSeparator = Mid(0.5, 2, 1)
    End Function

    Function aggiornaSepDecimale(ByRef record) As String '
        ' Moves every separator in the record to the local one: commas become "." where the local
        ' separator is ".", and dots become the local separator otherwise.
        If Mid(0.5, 2, 1) = "." Then
            aggiornaSepDecimale = Replace(record, ",", decimalSeparator)
        Else
            aggiornaSepDecimale = Replace(record, ".", decimalSeparator)
        End If
    End Function

    Function mergeImgSideBySide(ByVal pic1 As Image, ByVal pic2 As Image) As Image
        Dim totWidth, totHeight As Integer
        Dim tempBmp As Bitmap
        Dim tempGraphics As Graphics

        totWidth = pic1.Width + pic2.Width
        ' The result is as wide as both images together and as tall as the taller one. The area
        ' not covered by the shorter image is left as drawn by a new Bitmap.
        If pic1.Height >= pic2.Height Then totHeight = pic1.Height Else totHeight = pic2.Height

        tempBmp = New Bitmap(totWidth, totHeight)
        tempGraphics = Graphics.FromImage(tempBmp)
        tempGraphics.DrawImage(pic1, 0, 0)
        tempGraphics.DrawImage(pic2, pic1.Width, 0)
        mergeImgSideBySide = tempBmp
        tempGraphics.Dispose()
    End Function

    Function mergeImgUpDown(ByVal pic1 As Image, ByVal pic2 As Image) As Image
        Dim totWidth, totHeight As Integer
        Dim tempBmp As Bitmap
        Dim tempGraphics As Graphics

        ' Mirrors mergeImgSideBySide: the width is the wider image and the heights are added, with
        ' pic2 drawn below pic1.
        If pic1.Width >= pic2.Width Then totWidth = pic1.Width Else totWidth = pic2.Width
        totHeight = pic1.Height + pic2.Height

        tempBmp = New Bitmap(totWidth, totHeight)
        tempGraphics = Graphics.FromImage(tempBmp)
        tempGraphics.DrawImage(pic1, 0, 0)
        tempGraphics.DrawImage(pic2, 0, pic1.Height)
        mergeImgUpDown = tempBmp
        tempGraphics.Dispose()
    End Function

    Function StrToByteArray(ByVal str As String) As Byte()
        Dim encoding As New System.Text.UTF8Encoding()
        Return encoding.GetBytes(str)
    End Function

    Function BufferToMsg(ByVal buffer As Byte()) As String
        Dim msg() As Byte
        Dim arrayLength As Int16
        ReDim msg(0)

        msg(0) = 0 'init of pic's counter
        arrayLength = 1 'offset for pic's counter

        ' Skips index 0, which holds the board's counter, and scans for CR (13). Without a CR the
        ' index runs past the end of the buffer and throws.
        Do Until buffer(arrayLength) = 13
            arrayLength += 1
        Loop

        ' The CR is at index arrayLength, so arrayLength-1 bytes are copied from index 1. For
        ' example, {5, ':', '9', '8', 13} stops at 4 and yields ":98".
        ReDim Preserve msg(arrayLength - 2)
        System.Buffer.BlockCopy(buffer, 1, msg, 0, arrayLength - 1)
        Dim encoding As New UTF8Encoding
        Return encoding.GetString(msg)

    End Function

    '-------------è una variante al posto della classica Bytes_To_String--------------
    Public Function Bytes_To_String2(ByVal bytes_Input As Byte()) As String

        ' Produces dash-separated hex pairs, e.g. bytes 1 and 171 give "01-AB".
        Return BitConverter.ToString(bytes_Input, 0)

    End Function

    Public Sub DisplayException(ByVal moduleName As String, ByVal methodName As String, ByVal e As Exception)
        Dim title As String
        Dim msg As String

        ' Only e.Message is shown, so the stack trace and inner exceptions are not displayed.
        msg = "Exception: " + e.Message + vbCrLf + _
            "Module: " + moduleName + vbCrLf + _
            "Method: " + methodName

        title = "Unexpected Exception"
        MessageBox.Show(msg, title, MessageBoxButtons.OK)
    End Sub
End Module
