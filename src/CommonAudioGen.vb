''' <summary>
''' Holds the program-wide settings for the audio generator: a registry key, the log and CSV export
''' file names, vendor and product identifiers with device ID strings, and firmware version fields
''' that start as placeholders. Device commands are text that begins with a colon; most end with a
''' carriage return, but the read-table and send-table prefixes do not. GetCMDTable builds a new
''' lookup from command codes to their constant names as text on each call. restartApplication
''' informs the user, closes frmMain, pumps the message loop 51 times with 1 ms pauses so the close
''' is processed, then relaunches and ends this process.
''' </summary>
Module CommonAudioGen

    Public eventNr As Int16
    Public Const REGISTRY_KEY As String = "Software\BrareVik\AudioGen\"
    Public Const DEBUG_LOG_FILENAME As String = "AudioGenDebug.log"
    Public Const FILENAME_EXPORT As String = "WaveTable.csv"

    Public Const VENDOR_ID As UInt16 = 1240
    Public ProductID = New Integer() {65033}   'SigGen 65033 or 65037
    Public Const PRODUCT_ID As UInt16 = 65033  'SigGen1 65033 or 65037
    Public Const STR_ID As String = "teltatix AudioGen  "
    Public Const DESC_ID As String = "teltatix AudioGenerator"

    Public versionFW As String = "--.--"
    Public descrFW As String = ""
    Public Const CURRENT_SW As String = "01.00"

    Public Const CMD_SYNC = ":" & vbCr

    Public Const CMD_ReadTable = ":10"
    Public Const CMD_SendTable = ":20"
    Public Const CMD_EnableCustom = ":227" & vbCr
    Public Const CMD_DisableCustom = ":225" & vbCr
    Public Const CMD_TAKECONTROL = ":95" & vbCr
    Public Const CMD_EXITCONTROL = ":96" & vbCr
    Public Const CMD_ALIVE = ":98" & vbCr
    Public Const CMD_ID = ":99" & vbCr
    Public Const CMD_RESETPIC = ":*" & vbCr

    Function GetCMDTable() As Hashtable
        Dim cmdTable As New Hashtable

        cmdTable.Add(CMD_ReadTable, "CMD_ReadTable")
        cmdTable.Add(CMD_SendTable, "CMD_SendTable")
        cmdTable.Add(":22", "CMD_EnableCustom")
        cmdTable.Add(":95", "CMD_TAKECONTROL")
        cmdTable.Add(":96", "CMD_EXITCONTROL")
        cmdTable.Add(":98", "CMD_ALIVE")
        cmdTable.Add(":99", "CMD_ID")
        cmdTable.Add(CMD_RESETPIC, "CMD_RESETPIC")
        Return cmdTable
    End Function


    Public Sub restartApplication()
        Dim strAppName As String = System.IO.Path.GetFileName(Application.ExecutablePath)

        MsgBox(strAppName + " now restarts.", MsgBoxStyle.Information, CommonAudioGen.STR_ID)
        frmMain.Close()

        For i As Integer = 0 To 50
            Application.DoEvents()
            Threading.Thread.Sleep(1)
        Next i

        'Execute again
        Application.Restart()

        'Stop running this version of the application.
        Beep()
        End
    End Sub

End Module
