Imports System.IO
Imports System.Text
Imports ICSharpCode.SharpZipLib.Zip
Imports Xunit
Imports Clipanizer.Update

Public Class UpdaterTests

    Public Sub New()
        Clipanizer.Settings.Main.SaveSetting("Lang", "en", "General")
    End Sub

    Private Shared Function NewFolder() As String
        Return Directory.CreateDirectory(Path.Combine(Path.GetTempPath, Path.GetRandomFileName)).FullName
    End Function

    Private Shared Function MakeZip(ByVal ParamArray Entries As String()) As String
        Dim archive As String = Path.Combine(NewFolder(), "update.zip")
        Using zip As New ZipOutputStream(File.Create(archive))
            For Each entry As String In Entries
                Dim parts As String() = entry.Split("="c)
                zip.PutNextEntry(New ZipEntry(parts(0)))
                Dim bytes As Byte() = Encoding.UTF8.GetBytes(parts(1))
                zip.Write(bytes, 0, bytes.Length)
            Next
        End Using
        Return archive
    End Function

    ''' <summary>
    ''' Starts the updater's form as Sub Main does and waits for its last title and status.
    ''' </summary>
    Private Shared Function RunUpdate(ByVal ZipUrl As String, ByVal ProgramFolder As String) As String()
        Using form As New frmUpdate, answer As New Timer With {.Interval = 100, .Enabled = True}
            ' Message boxes are closed as a user would.
            AddHandler answer.Tick, Sub() Application.OpenForms.OfType(Of Form).Where(Function(other) other IsNot form).ToList.ForEach(Sub(other) other.Close())
            form.ZipUrl = ZipUrl
            form.pathExeDir = ProgramFolder
            form.Show()
            Dim title As Control = form.Controls("lblTitle")
            Dim timeout As Date = Date.Now.AddSeconds(30)
            Do Until title.Text = "Update completed!" OrElse title.Text = "Update failed" OrElse Date.Now > timeout
                Application.DoEvents()
                Threading.Thread.Sleep(20)
            Loop
            Return {title.Text, form.Controls("lblStatus").Text}
        End Using
    End Function

    <Fact>
    Public Sub UpdateReplacesAndAddsProgramFiles()
        Dim program As String = NewFolder()
        Directory.CreateDirectory(Path.Combine(program, "lib"))
        File.WriteAllText(Path.Combine(program, "Clipanizer.exe"), "old")
        File.WriteAllText(Path.Combine(program, "lib", "a.dll"), "old")
        File.WriteAllText(Path.Combine(program, "notes.txt"), "keep")
        Dim archive As String = MakeZip("Clipanizer.exe=new", "lib/a.dll=new", "lib/b.dll=added")

        Dim result As String() = RunUpdate(New Uri(archive).AbsoluteUri, program)
        Assert.Equal("Update completed!", result(0))
        Assert.StartsWith("Clipanizer has updated successfully.", result(1))
        Assert.Equal("new", File.ReadAllText(Path.Combine(program, "Clipanizer.exe")))
        Assert.Equal("new", File.ReadAllText(Path.Combine(program, "lib", "a.dll")))
        Assert.Equal("added", File.ReadAllText(Path.Combine(program, "lib", "b.dll")))
        Assert.Equal("keep", File.ReadAllText(Path.Combine(program, "notes.txt")))
        Assert.False(Directory.Exists(Path.Combine(program, "backup_rollback")))
        Assert.False(Directory.Exists(Path.Combine(Path.GetTempPath, "Clipanizer Update")))
    End Sub

    <Fact>
    Public Sub FailedDownloadOrMissingFolderIsReported()
        Assert.Equal({"Update failed", "An error occured while downloading the update files."},
                     RunUpdate(New Uri(Path.Combine(NewFolder(), "missing.zip")).AbsoluteUri, NewFolder()))

        Dim result As String() = RunUpdate(New Uri(MakeZip("a.txt=a")).AbsoluteUri, Path.Combine(NewFolder(), "missing"))
        Assert.Equal("Update failed", result(0))
        Assert.Contains("(c01)", result(1))

        ' A file where the program has a folder fails to unpack, and the backup is copied back.
        Dim program As String = NewFolder()
        Directory.CreateDirectory(Path.Combine(program, "lib"))
        File.WriteAllText(Path.Combine(program, "Clipanizer.exe"), "old")
        result = RunUpdate(New Uri(MakeZip("Clipanizer.exe=new", "lib=file")).AbsoluteUri, program)
        Assert.Equal("Update failed", result(0))
        Assert.Contains("(c04)", result(1))
        Assert.Equal("old", File.ReadAllText(Path.Combine(program, "Clipanizer.exe")))
    End Sub

    <Fact>
    Public Sub TextsFollowClipanizersLanguage()
        Dim systemText As String = If(Globalization.CultureInfo.InstalledUICulture.ToString.StartsWith("de"), "Abbrechen", "Cancel")
        For Each pair In {({"de", "Abbrechen"}), ({"en", "Cancel"}), ({"Auto", systemText}), ({"fr", systemText})}
            Clipanizer.Settings.Main.SaveSetting("Lang", pair(0), "General")
            Assert.Equal(pair(1), Main.GetString("Cancel", "Abbrechen"))
        Next
    End Sub

    <Fact>
    Public Sub UnzipWritesNestedAndEmptyFilesButNothingOutside()
        Dim destination As String = NewFolder()
        clsUnzip.UnpackData(destination, MakeZip("d/=", "a/b/c.txt=deep", "empty.txt=", "top.txt=top", "e/empty.txt="))
        Assert.Equal("deep", File.ReadAllText(Path.Combine(destination, "a", "b", "c.txt")))
        Assert.True(Directory.Exists(Path.Combine(destination, "d")))
        Assert.Equal(0, New FileInfo(Path.Combine(destination, "e", "empty.txt")).Length)
        Assert.Equal(0, New FileInfo(Path.Combine(destination, "empty.txt")).Length)
        Assert.Equal("top", File.ReadAllText(Path.Combine(destination, "top.txt")))

        Dim inner As String = Directory.CreateDirectory(Path.Combine(NewFolder(), "program")).FullName
        Assert.Throws(Of IOException)(Sub() clsUnzip.UnpackData(inner, MakeZip("../outside.txt=escaped")))
        Assert.False(File.Exists(Path.Combine(Path.GetDirectoryName(inner), "outside.txt")))
    End Sub

    <Fact>
    Public Sub TruncatedArchiveLeavesNoFileOpen()
        Dim text As New StringBuilder
        For i As Integer = 1 To 300
            text.Append(Guid.NewGuid.ToString)
        Next
        Dim archive As String = MakeZip("Clipanizer.exe=" & text.ToString)
        Dim truncated As String = Path.Combine(Path.GetDirectoryName(archive), "corrupt.zip")
        File.WriteAllBytes(truncated, File.ReadAllBytes(archive).Take(2000).ToArray)

        Dim destination As String = NewFolder()
        Assert.ThrowsAny(Of Exception)(Sub() clsUnzip.UnpackData(destination, truncated))
        File.WriteAllText(Path.Combine(destination, "Clipanizer.exe"), "old")
        File.Delete(truncated)
    End Sub

End Class
