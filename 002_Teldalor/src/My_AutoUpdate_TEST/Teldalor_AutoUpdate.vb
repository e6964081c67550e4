Imports Teldalor
Imports System.Xml
Imports System.IO
Imports System.Net
Imports Microsoft.Win32

Namespace Global.My_AutoUpdate_TEST
''' <summary>
''' Checks a remote server for a newer build of the running application and, when one is found,
''' fetches and launches a separate updater program. AutoUpdate downloads an XML manifest into the
''' startup folder and loads each child of its root into the hashtable as name-to-text pairs. It
''' then compares the Version entry with Application.ProductVersion. When they differ,
''' LoadAutoUpdate_EXE refreshes the updater file from the same remote folder, and AutoUpdate then
''' starts it. The web client and remote URI are set in AutoUpdate, so LoadAutoUpdate_EXE depends on
''' that call coming first.
''' </summary>
Class Teldalor_AutoUpdate
    Private sProductName As String = ""
    Private sfile As String = "Teldalor_Update.xml"
    Private sRemoteUri As String = ""
    Public COMMAND As String = ""
    Private doc_Update As New XmlDocument
    Private HT As New Hashtable

    Private myWebClient As System.Net.WebClient
    ''' <summary>
    ''' Returns -2 if the manifest download or load fails, 0 for an empty manifest root, 1 when
    ''' versions match, 2 once the updater starts, -1 if it fails to start, and -3 if fetching it
    ''' fails.
    ''' </summary>
    Public Function AutoUpdate(ByVal sRemotePath As String, ByVal sProductName As String) As Integer
        myWebClient = New System.Net.WebClient()

        sRemotePath = sRemotePath.ToLower()
        sRemotePath = sRemotePath.Replace("http://", "")
        sRemoteUri = "http://" + sRemotePath + "/" + sProductName + "/"

        Try
            ' Cleared because HT.Add throws on a key already present from an earlier call.
            HT.Clear()
            ' -- 下載檔案 -- 
            myWebClient.DownloadFile(sRemoteUri + sfile, Application.StartupPath + "/" + sfile)
            doc_Update.Load(Application.StartupPath + "/" + sfile)
            For Each xn As XmlNode In doc_Update.DocumentElement.ChildNodes
                HT.Add(xn.Name, xn.InnerText)
            Next
        Catch ex As Exception

            MessageBox.Show("下載更新檔(Teldalor_Update.xml) 錯誤!!")
            Return -2
        End Try

        If HT.Count = 0 Then
            Return 0
        End If

        Dim tempVersion As String = HT("Version").ToString()

        ' check version
        If (tempVersion = Application.ProductVersion) Then

            Return 1
        Else

            If LoadAutoUpdate_EXE() Then
                Try

                    Dim myProcess As System.Diagnostics.Process
                    myProcess = System.Diagnostics.Process.Start(Application.StartupPath & "\Teldalor_AutoUpdate_EXE.exe")
                    myProcess.PriorityBoostEnabled = True
                    Return 2

                Catch ex As Exception
                    MessageBox.Show(ex.Message)
                    Return -1
                End Try

            Else
                Return -3
            End If
        End If
    End Function


    Private Function LoadAutoUpdate_EXE() As Boolean

        If (IO.File.Exists(Application.StartupPath + "\Teldalor_AutoUpdate_EXE.exe")) Then


            Dim tempMoveFile As String = ""
            ' Timestamp suffix gives the backup a name unlikely to collide with an earlier backup.
            tempMoveFile = (Application.StartupPath + "\Teldalor_AutoUpdate_EXE.exe_" + DateTime.Now.Year.ToString + DateTime.Now.Month.ToString + DateTime.Now.Day.ToString)
            tempMoveFile = tempMoveFile + DateTime.Now.Hour.ToString + DateTime.Now.Minute.ToString + DateTime.Now.Second.ToString
            Try

                ' The old updater is moved aside first, and the catch moves it back if no new file
                ' arrived.
                IO.File.Move(Application.StartupPath + "\Teldalor_AutoUpdate_EXE.exe", tempMoveFile)

                myWebClient.DownloadFile(sRemoteUri + "\Teldalor_AutoUpdate_EXE.exe", Application.StartupPath + "\Teldalor_AutoUpdate_EXE.exe")

            Catch ex As Exception
                If Not IO.File.Exists(Application.StartupPath + "\Teldalor_AutoUpdate_EXE.exe") Then IO.File.Move(tempMoveFile, Application.StartupPath + "\Teldalor_AutoUpdate_EXE.exe")
                MessageBox.Show("AutoUpdate 程式下載失敗")
                Return False

            End Try

            ' The backup is removed only after the download succeeded.
            IO.File.Delete(tempMoveFile)
        Else
            Try
                myWebClient.DownloadFile(sRemoteUri + "\Teldalor_AutoUpdate_EXE.exe", Application.StartupPath + "\Teldalor_AutoUpdate_EXE.exe")
            Catch ex As Exception
                MessageBox.Show("AutoUpdate 程式下載失敗")
                Return False

            End Try
        End If


        Return True
    End Function

    Private Function CoverStringTOList(ByVal temp() As String, ByVal TempList As List(Of String)) As List(Of String)
        Dim i As Integer = 0
        For i = 0 To temp.Length - 1 Step 1
            TempList.Add(temp(i))
        Next
        Return TempList
    End Function
    Private LsitOfArgs As List(Of String)

End Class
End Namespace
