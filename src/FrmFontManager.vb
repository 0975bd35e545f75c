' Lets the user keep the list of font folders in CurCFG.FontFolders, whose entries start at index
' 1, and shows those folders and the .chr files in each. Adding or removing a folder rewrites that
' array and then calls GetFontList, DisplaySettings and SetupWatchers in that order, so the font
' list, both list views and the file watchers follow the new folders. The watchers only raise a
' flag, and tmrRefresh polls that flag and does the rebuild itself. The font list view mixes
' yellow folder header rows with font rows whose Tag holds the file path, and the delete command
' relies on that layout.
Partial Public Class FrmFontManager
    Dim FontWatcher() As IO.FileSystemWatcher
    Dim bDisplayUpdate As Boolean = False

    Private Sub FrmFontManager_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        RestoreFormPosition(Me)
        ApplyThemeColors()
        ' Polling starts here, but the flag stays False until Shown has created the watchers and
        ' one of them fires.
        TimerEnable(tmrRefresh, 100)
    End Sub

    Private Sub FrmFontManager_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        SaveFormPosition(Me)
        ' Stopping the timer first keeps a pending watcher flag from rebuilding the lists while
        ' the form closes.
        tmrRefresh.Enabled = False
        ' The font list is refreshed before FrmTextSettings is told to update, so folder changes
        ' made here reach that form.
        GetFontList()
        FrmTextSettings.UpdateFontList()
    End Sub

    Private Sub FrmFontManager_Shown(sender As Object, e As EventArgs) Handles MyBase.Shown
        DisplaySettings()
        SetupWatchers()
    End Sub

    Private Sub FrmFontManager_Resize(sender As Object, e As EventArgs) Handles MyBase.Resize
        With SplitContainer1
            .Left = 5
            .Width = Me.Width - 25
            .Top = MenuStrip1.Height + 5
            ' Fixed margins keep the split container between the menu and the status strip; each
            ' column is set 25 narrower than its list view so that one column fills the view.
            .Height = Me.Height - .Top - StatusStrip1.Height - 45
        End With
        colFolders.Width = lvFolders.Width - 25
        colFonts.Width = lvFonts.Width - 25
    End Sub

    Private Sub DisplaySettings()
        Dim s As String
        Dim itmX As ListViewItem
        ' Index 0 is never filled; the n-th font found across all folders goes to AllFonts(n).
        Dim AllFonts(0) As String
        Dim nFonts As Integer = 0
        CheckFontFolders()

        ' With no folder list yet, a one-folder list is created with the data folder's Fonts
        ' subfolder at index 1, leaving index 0 empty as elsewhere.
        If IsNothing(CurCFG.FontFolders) Then
            ReDim CurCFG.FontFolders(1)
            CurCFG.FontFolders(1) = IO.Path.Combine(myDataFolder, "Fonts")
            GetFontList()
        End If

        'Folders
        lvFolders.Items.Clear()
        For Each s In CurCFG.FontFolders
            ' Empty entries, including the unused index 0, are skipped here and in both loops
            ' below.
            If s <> "" Then
                lvFolders.Items.Add(s)
            End If
        Next
        'Create a list of all fonts
        For Each s In CurCFG.FontFolders
            If s <> "" Then
                For Each file As String In IO.Directory.GetFiles(s, "*.chr")
                    nFonts += 1
                    ReDim Preserve AllFonts(nFonts)
                    AllFonts(nFonts) = ProperCase(GetFName(file))
                Next
            End If
        Next
        'Fonts
        lvFonts.Items.Clear()
        For Each SingleFolder As String In CurCFG.FontFolders
            If SingleFolder <> "" Then
                ' Add Header folder
                itmX = New ListViewItem() With {.Text = SingleFolder, .BackColor = Color.Yellow}
                lvFonts.Items.Add(itmX)
                For Each file As String In IO.Directory.GetFiles(SingleFolder, "*.chr")
                    s = ProperCase(GetFName(file))
                    itmX = New ListViewItem() With {.Text = s, .Tag = file}
                    If IsDuplicate(s, AllFonts) Then
                        itmX.BackColor = Color.LightGray
                    End If
                    lvFonts.Items.Add(itmX)
                Next
            End If
        Next

    End Sub

    Private Sub SetupWatchers()
        Dim i As Integer = 0
        ' The watchers of the earlier folder list are released before it is rebuilt.
        If Not IsNothing(FontWatcher) Then
            For i = 1 To UBound(FontWatcher)
                If Not IsNothing(FontWatcher(i)) Then FontWatcher(i).Dispose()
            Next i
        End If
        ' There is one slot per folder index; slots for empty or missing folders stay Nothing, so
        ' such a folder is not watched until SetupWatchers runs again.
        ReDim FontWatcher(UBound(CurCFG.FontFolders))
        For i = 1 To UBound(CurCFG.FontFolders)
            If CurCFG.FontFolders(i) <> "" Then
                If IO.Directory.Exists(CurCFG.FontFolders(i)) Then
                    FontWatcher(i) = New IO.FileSystemWatcher
                    With FontWatcher(i)
                        .Path = CurCFG.FontFolders(i)
                        .IncludeSubdirectories = False
                        .Filter = "*.chr"
                    End With
                    ' WatcherEvent takes no parameters, and VB's relaxed delegate conversion lets
                    ' it handle all three events.
                    AddHandler FontWatcher(i).Created, AddressOf WatcherEvent
                    AddHandler FontWatcher(i).Deleted, AddressOf WatcherEvent
                    AddHandler FontWatcher(i).Renamed, AddressOf WatcherEvent
                    FontWatcher(i).EnableRaisingEvents = True
                    components.Add(FontWatcher(i)) ' released with the form
                End If
            End If
        Next i
    End Sub

    ''' <summary>
    ''' Watcher events can arrive on other threads, so this only sets the flag and leaves the list
    ''' views to the timer.
    ''' </summary>
    Private Sub WatcherEvent()
        bDisplayUpdate = True
    End Sub

    Private Sub TmrRefresh_Tick(sender As Object, e As EventArgs) Handles tmrRefresh.Tick
        If bDisplayUpdate Then
            ' The flag is cleared before the rebuild, so a change seen during the rebuild sets it
            ' again and causes another rebuild on a later tick; the timer stays off meanwhile.
            bDisplayUpdate = False
            tmrRefresh.Enabled = False
            DisplaySettings()
            tmrRefresh.Enabled = True
        End If
    End Sub

    Private Sub MnuFileAddFolder_Click(sender As Object, e As EventArgs) Handles mnuFileAddFolder.Click
        Dim sNewFolder As String = BrowseForFolder("Select a folder to search for fonts")
        If sNewFolder = "" Then
            Exit Sub
        End If
        ' Appends at the next index. The array must already exist, which DisplaySettings ensures
        ' when the form is shown.
        ReDim Preserve CurCFG.FontFolders(UBound(CurCFG.FontFolders) + 1)
        CurCFG.FontFolders(UBound(CurCFG.FontFolders)) = sNewFolder
        GetFontList()
        DisplaySettings()
        SetupWatchers()
    End Sub

    Private Sub MnuFileRemoveFolder_Click(sender As Object, e As EventArgs) Handles mnuFileRemoveFolder.Click
        If lvFolders.Items.Count = 0 Then
            Exit Sub
        End If
        Dim i As Integer
        ' Walking backwards keeps RemoveAt from shifting items not yet visited. For example, A, B,
        ' C with B selected leaves A and C, and the array is rebuilt as FontFolders(1)=A,
        ' FontFolders(2)=C.
        For i = lvFolders.Items.Count To 1 Step -1
            If lvFolders.Items(i - 1).Selected = True Then
                lvFolders.Items.RemoveAt(i - 1)
            End If
        Next
        ReDim CurCFG.FontFolders(lvFolders.Items.Count)
        For i = 1 To lvFolders.Items.Count
            CurCFG.FontFolders(i) = lvFolders.Items(i - 1).Text
        Next
        GetFontList()
        DisplaySettings()
        SetupWatchers()
    End Sub

    Private Sub MnuFileConvertFont_Click(sender As Object, e As EventArgs) Handles mnuFileConvertFont.Click
        Dim sPath As String = ""
        CheckFontFolders()
        ' The target folder is the selected one, else the first configured one, else a newly
        ' browsed folder that is also appended to the list.
        If lvFolders.SelectedItems.Count > 0 Then
            sPath = lvFolders.SelectedItems(0).Text
        ElseIf UBound(CurCFG.FontFolders) > 0 Then
            sPath = CurCFG.FontFolders(1)
        Else
            sPath = BrowseForFolder("Select a folder to save the font")
            If sPath = "" Then
                Exit Sub
            End If
            ReDim Preserve CurCFG.FontFolders(UBound(CurCFG.FontFolders) + 1)
            CurCFG.FontFolders(UBound(CurCFG.FontFolders)) = sPath
        End If
        ' The path is quoted so that a folder with spaces reaches the converter as one argument.
        ShellFile(IO.Path.Combine(AppPath, "ttf_to_chr.exe"), "-PATH=""" & sPath & """")
    End Sub

    Private Sub MnuFileExit_Click(sender As Object, e As EventArgs) Handles mnuFileExit.Click
        Me.Close()
    End Sub

    Private Sub mnuFileDeleteFonts_Click(sender As Object, e As EventArgs) Handles mnuFileDeleteFonts.Click
        If lvFonts.Items.Count = 0 Then
            Exit Sub
        End If
        If lvFonts.SelectedItems.Count = 0 Then
            Exit Sub
        End If
        Dim rtn As MsgBoxResult = MsgBox("Are you sure you want to delete the selected fonts?", vbQuestion + vbYesNo, "StickFont")
        If rtn <> MsgBoxResult.Yes Then
            Exit Sub
        End If
        Dim i As Integer
        Dim nFilesRemoved As Integer = 0
        Dim spath As String = ""
        For i = 0 To lvFonts.Items.Count - 1
            ' Folder header rows are found only by their yellow back colour, which must match the
            ' colour DisplaySettings gives them. Each font row deletes the file DisplaySettings
            ' stored in its Tag, and a selected header is never deleted.
            If lvFonts.Items(i).BackColor = Color.Yellow Then ' Header path
                spath = lvFonts.Items(i).Text
            ElseIf lvFonts.Items(i).Selected = True Then
                Dim sFileToDelete As String = lvFonts.Items(i).Tag
                If IO.File.Exists(sFileToDelete) Then
                    IO.File.Delete(sFileToDelete)
                    nFilesRemoved += 1
                End If
            End If
        Next
        ' The list view is not rebuilt here; deletions in watched folders reach it through the
        ' watchers and the timer.
        If nFilesRemoved = 0 Then
            MsgBox("No files were deleted!", vbInformation, "StickFont")
        ElseIf nFilesRemoved = 1 Then
            MsgBox("1 file was deleted!", vbInformation, "StickFont")
        Else
            MsgBox(nFilesRemoved & " files were deleted!", vbInformation, "StickFont")
        End If
    End Sub

End Class
