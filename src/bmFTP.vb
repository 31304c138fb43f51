Imports System.IO
Imports System.Net

Public Module bmFTP
    ''' <summary>
    ''' Downloads psFile from the FTP server of the INI's [FTP] section (Host, Port, User,
    ''' Password, Folder) into App.Path, in place of the file there whose name matches psFile
    ''' without regard to case. The old file is replaced only after the whole download has
    ''' arrived, by moving the download over it.
    ''' </summary>
    Public Function FTPUpdateProg(ByVal psFile As String, ByVal pbShowMsg As Boolean) As Boolean
        Dim lsTemp As String = Path.GetTempFileName()
        Dim lsMsg As String
        Dim lbOK As Boolean = False
        Try
            Dim lsPort As String = getIni("FTP", "Port"), lsFolder As String = getIni("FTP", "Folder").Trim("/"c)
            Dim lsUri As String = "ftp://" & getIni("FTP", "Host") & ":" & If(lsPort = "", "21", lsPort) & "/"
            If lsFolder <> "" Then lsUri &= lsFolder & "/"
            Dim lRequest As FtpWebRequest = WebRequest.Create(lsUri & psFile)
            lRequest.Method = WebRequestMethods.Ftp.DownloadFile
            lRequest.Credentials = New NetworkCredential(getIni("FTP", "User"), getIni("FTP", "Password"))
            lRequest.Timeout = 30000
            Using lResponse = lRequest.GetResponse(), lStream = lResponse.GetResponseStream(), lOut = File.Create(lsTemp)
                lStream.CopyTo(lOut)
            End Using
            Dim lsTarget As String = App.Path & "\" & psFile
            For Each lsFile In Directory.GetFiles(App.Path)
                If String.Compare(Path.GetFileName(lsFile), psFile, True) = 0 Then lsTarget = lsFile : Exit For
            Next
            File.Delete(lsTarget)
            File.Move(lsTemp, lsTarget)
            lsMsg = _T("程式更新完成:", "") & psFile
            lbOK = True
        Catch ex As Exception
            lsMsg = _T("程式更新失敗:", "") & ex.Message
        End Try
        File.Delete(lsTemp)
        WriteLog(lsMsg)
        If pbShowMsg Then frmMsg.ShowMsg(lsMsg)
        Return lbOK
    End Function
End Module
