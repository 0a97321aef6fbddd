''' <summary>
''' Gathers helpers and shared state: a wave table buffer with its axis limits, number format
''' strings, conversions between reflection dB, SWR and a scaled value, and locale-aware decimal
''' handling for CSV records. It also finds or creates the shared data folder, merges two images
''' into one bitmap, converts between strings and UTF-8 byte buffers, and shows exception details.
''' The enums, Win32 declarations and timeout constants carry no logic of their own.
''' </summary>
Module CommonFunctions

    Public Const SEPARATOR = ";"         'separatore dati vcf or csv
    Public Const DATA_TABLE_NR = 4


    Public CommandLineArgs As System.Collections.ObjectModel.ReadOnlyCollection(Of String)

    Public Const maxRetry As Int16 = 3

    Public ASSE_Y As Int16 = 255
    Public ASSE_X As Int16 = 255
    ''' <summary>
    ''' New Byte(ASSE_X) {} takes an upper bound, not a length, so the buffer holds 256 entries
    ''' indexed 0..255; it is sized once from ASSE_X's initial value and does not follow later
    ''' changes to it.
    ''' </summary>
    Public dataTable As Byte() = New Byte(ASSE_X) {}

    Public fondoScalaVolt As Single = 2.5

    ' formati per numeri
    Public Const format_x As String = "##0"
    Public Const format_y As String = "##0"
    Public Const format_dB As String = "#0.0"               't0.1
    Public Const format_dB2 As String = "#0.00"             'x
    Public Const format_V As String = "#0.00"               'x
    Public Const format_mV3 As String = "#0.000"            'x
    Public Const format_mV2 As String = "#0.00"             'x
    Public Const format_mV4 As String = "#0.0000"           'x
    Public Const format_mV6 As String = "#0.000000"         'x
    Public Const format_freq As String = "###,###,##0"      't1
    Public Const format_freq2 As String = "###,###,#0 "     't10
    Public Const format_freq3 As String = "###,###,#  "     't100
    Public Const format_Swr As String = "#0.00"             't0,01
    Public Const format_time As String = "#0.0"

    Public vRef As Double = 2.5 'default value -> 5000 / 2
    Public ADCstep As Double = 0.00244379

    ''' <summary>
    ''' 10^(dB/20) gives the reflection magnitude v, and (1+v)/(1-v) the SWR; -20 dB gives v 0.1 and
    ''' 1.1/0.9, formatted as 1.22.
    ''' </summary>
    Function dBtoSwr(ByVal dB As Single) As String
        Dim vv As Double, Swr As Double
        ' At zero or positive dB, v would be at least 1 and the divisor zero or negative, so "Inf"
        ' is returned instead.
        If dB >= 0 Then
            Return "Inf"
        Else
            vv = 10 ^ (dB / 20)
            Swr = (1 + vv) / (1 - vv)
        End If

        dBtoSwr = Format(Swr, format_Swr)
    End Function

    ''' <summary>
    ''' The reflection ratio (1-swr)/(1+swr) is negative for any SWR above 1, so its absolute value
    ''' is taken before the log; SWR 2 gives 1/3 and 20*log10(1/3), formatted as -9.5.
    ''' </summary>
    Function SwrToDb(ByVal swr As Single) As String
        Dim gg As Single
        gg = (1 - swr) / (1 + swr)
        SwrToDb = Format((20 * Math.Log10(Math.Abs(gg))), format_dB)
    End Function

    ''' <summary>
    ''' Multiplies by 50 and reuses the one-decimal format, so SWR 1.5 gives 75.0.
    ''' </summary>
    Function SwrToZ(ByVal swr As Single) As String
        SwrToZ = Format(50 * swr, format_dB)
    End Function

    ''' <summary>
    ''' Returns the common application data folder plus a fixed subfolder, creating the subfolder
    ''' when missing; if the check or the creation throws, "C:" is returned, so a path string always
    ''' comes back but not always the subfolder.
    ''' </summary>
    Public Function getdataDir() As String
        Dim Appo As String = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & "\BrareVik"
        Dim dirInfo As New IO.DirectoryInfo(Appo)

        Try
            If dirInfo.Exists Then
                Return Appo
            Else
                dirInfo.Create()
            End If
        Catch
            Appo = "C:"
        End Try
        Return Appo
    End Function

    ''' <summary>
    ''' Rounds up to a multiple of 10: a whole Valore/10 keeps the value, otherwise the integer part
    ''' plus one is scaled back. 23 gives 30 and 40 stays 40; Int floors, so -23 gives (-3+1)*10 =
    ''' -20.
    ''' </summary>
    Function Arrotonda10(ByVal Valore As Double) As Double
        Dim resto As Double
        resto = Valore / 10

        Select Case Int(resto)
            Case resto : Arrotonda10 = Valore
            Case Else : Arrotonda10 = (Int(resto) + 1) * 10
        End Select
    End Function

    'Convert a integer number to a decimal digits to a BCD value
    Function Dec2BCD(ByRef N10 As Integer)
        ' The tens digit goes to the high nibble and the units digit to the low nibble, returned
        ' as a one-character string with that code; 42 gives (40/10)*16+2 = 66, so Chr(66). Each
        ' nibble holds one digit only for 0..99.
        Dec2BCD = Chr((N10 - N10 Mod 10) / 10 * 16 + N10 Mod 10)
    End Function


    Private Const LOCALE_USER_DEFAULT As Int32 = 1024
    Private Const LOCALE_SDECIMAL As Int32 = &HE      'decimal separator
    Private Const LOCALE_STHOUSAND As Int32 = &HF     'thousand separator

    Private Declare Function GetLocaleInfo Lib "kernel32" Alias "GetLocaleInfoA" (ByVal Locale As Int32, ByVal LCType As Int32, ByVal lpLCData As String, ByVal cchData As Int32) As Int32

    'Recupera il valore delle impostazioni internazionali per separatore migliaia
    Function ThousandSeparator() As String
        Dim retVal As Int32
        Dim Sep As String
        ' The ten-character buffer gives the call room to write the separator; its length matches
        ' the cchData argument.
        Dim holder As String = New String("a"c, 10)
        ' The count GetLocaleInfo returns includes the terminating null, which is left out. It
        ' returns 0 on failure, which gives an empty string.
        retVal = GetLocaleInfo(LOCALE_USER_DEFAULT, LOCALE_STHOUSAND, holder, 10)
        Sep = Left(holder, Math.Max(retVal - 1, 0))

        ThousandSeparator = Sep
    End Function

    Function decimalSeparator() As String
        ' Formats 0.5 in the current culture and takes the second character, the decimal
        ' separator: "." from "0.5" or "," from "0,5".
        decimalSeparator = Mid((0.5), 2, 1)
    End Function

    ''' <summary>
    ''' With a "." culture every comma becomes a point; otherwise every point becomes the culture's
    ''' separator, so "1.25" turns into "1,25" under a comma culture.
    ''' </summary>
    Function aggiornaSepDecimale(ByRef record) As String
        If Mid((0.5), 2, 1) = "." Then
            Return Replace(record, ",", decimalSeparator)
        Else
            Return Replace(record, ".", decimalSeparator)
        End If
    End Function

    ''' <summary>
    ''' Draws pic2 right of pic1 on a bitmap as wide as both and as tall as the taller; 100x50 and
    ''' 80x70 give 180x70 with pic2 at x 100. The Graphics is disposed here; the returned bitmap
    ''' belongs to the caller.
    ''' </summary>
    Function mergeImgSideBySide(ByVal pic1 As System.Drawing.Image, ByVal pic2 As System.Drawing.Image) As System.Drawing.Image
        Dim mergeW As Integer = pic1.Width + pic2.Width
        Dim mergeH As Integer

        If pic1.Height >= pic2.Height Then
            mergeH = pic1.Height
        Else
            mergeH = pic2.Height
        End If

        Dim outImg As Bitmap = New Bitmap(mergeW, mergeH)
        Dim g As Graphics = Graphics.FromImage(outImg)
        g.DrawImage(pic1, 0, 0)
        g.DrawImage(pic2, pic1.Width, 0)
        mergeImgSideBySide = outImg
        g.Dispose()
    End Function

    Function mergeImgUpDown(ByVal pic1 As System.Drawing.Image, ByVal pic2 As System.Drawing.Image) As System.Drawing.Image
        Dim mergeW, mergeH As Integer

        'We want to add pic 1 above pic2.
        'Ensure the new image's width is the 
        'max of either pic1 or pic2.
        If pic1.Width >= pic2.Width Then
            mergeW = pic1.Width
        Else
            mergeW = pic2.Width
        End If

        'New image's height will be the sum 
        'of the two images' heights
        mergeH = pic1.Height + pic2.Height

        Dim outImg As Bitmap = New Bitmap(mergeW, mergeH)
        Dim g As Graphics = Graphics.FromImage(outImg)
        g.DrawImage(pic1, 0, 0)
        ' For 100x50 above 80x70 the result is 100x120, with pic2 starting at y 50.
        g.DrawImage(pic2, 0, pic1.Height)
        mergeImgUpDown = outImg
        g.Dispose()
    End Function

    Function StrToByteArray(ByVal str As String) As Byte()
        Dim enc As System.Text.UTF8Encoding = New System.Text.UTF8Encoding()
        Return enc.GetBytes(str)
    End Function

    ''' <summary>
    ''' Returns the text from byte 1 up to the first carriage return (13) after it, skipping byte 0
    ''' and decoding the rest as UTF-8. For ":99" followed by CR, i stops at 3 and "99" comes back.
    ''' The buffer must contain a 13 after index 0 within its length.
    ''' </summary>
    Function BufferToMsg(ByVal buffer() As Byte) As String
        Dim Msg() As Byte = {0}
        Dim i As Int16 = 1

        While buffer(i) <> 13
            i += 1
        End While

        Array.Resize(Msg, i - 1)

        System.Buffer.BlockCopy(buffer, 1, Msg, 0, i - 1)
        Dim enc As System.Text.UTF8Encoding = New System.Text.UTF8Encoding()
        Return enc.GetString(Msg)
    End Function


    Public Sub DisplayException(ByVal moduleName As String, ByVal methodName As String, _
    ByVal e As Exception)
        'Display a simple error message for any unhandled exception

        Dim Message As String = "Exception: " & e.Message & ControlChars.CrLf & _
        "Module: " & moduleName & ControlChars.CrLf & _
        "Method: " & methodName

        Dim Caption As String = "Unexpected Exception"

        MessageBox.Show(Message, Caption, MessageBoxButtons.OK)

    End Sub

    Enum ScaleMode As Integer
        Lin
        dBm
        dB
        Swr
    End Enum

    Enum onLineStatus As Integer
        offLine     '= 0
        inProgress  '= 1
        onLine      '= 2
        onLineLogging '= 3
        onHold   '= 4
        wait     '= 5
    End Enum

    Public flagAliveMsg As Boolean = False        'FLAG per GET scheduler

    Public TX_TIME As Integer = 0

    Declare Function GetTickCount Lib "kernel32.dll" Alias "GetTickCount" () As Int32

    Declare Sub Sleep Lib "kernel32" (ByVal dwMiliseconds As Integer)

    Declare Function QueryPerformanceCounter Lib "kernel32" (ByRef X As Long) As Boolean

    Declare Function QueryPerformanceFrequency Lib "kernel32" (ByRef X As Long) As Boolean

    Public Const HH_DISPLAY_TOPIC As Integer = &H0
    Public Const HH_DISPLAY_TOC As Integer = &H1
    Public Const HH_DISPLAY_INDEX As Integer = &H2
    Public Const HH_DISPLAY_SEARCH As Integer = &H3
    Public Const HH_HELP_CONTEXT As Integer = &HF
    Public Const HH_CLOSE_ALL As Integer = &H12

    Declare Function HtmlHelp Lib "hhctrl.ocx" Alias "HtmlHelpA" (ByVal hwnd As Integer, ByVal lpHelpFile As String, ByVal wCommand As Integer, ByVal dwData As String) As Integer

    Declare Function ReleaseCapture Lib "user32" () As Integer

    Public Const RETRY_MAX As Integer = 3
    Public Const DATA_COLLECT As Integer = 500

    Public Const RTX_DEFAULT_TIMEOUT As Integer = 1500
    Public Const RTX_BACKGROUND_TIMEOUT As Integer = 5000
    Public Const RX_BACKGROUND_TIMEOUT As Integer = 5000

End Module
