Imports System.ComponentModel
Imports System.Globalization
Imports System.IO
Imports System.Threading

''' <summary>
''' Settings menu (units, save/load settings, languages), closing the window, and Help > Release notes.
''' </summary>
<Collection("Form1")>
Public Class SettingsTests

    ''' <summary>
    ''' Runs action with settingsPath as it was before: its bytes are put back, or the file removed.
    ''' </summary>
    Private Shared Sub KeepingSettingsFile(f As _ralleRio.Form1, action As Action)
        ' The file is Nothing when it is absent. The Finally restores it even when an assertion
        ' inside the action throws.
        Dim before As Byte() = If(File.Exists(f.settingsPath), File.ReadAllBytes(f.settingsPath), Nothing)
        Try
            action()
        Finally
            If before Is Nothing Then
                File.Delete(f.settingsPath)
            Else
                File.WriteAllBytes(f.settingsPath, before)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Settings > Load settings; returns the messages it showed.
    ''' </summary>
    Private Shared Function LoadSettings(f As _ralleRio.Form1) As List(Of String)
        ' The Load settings handler is invoked directly, and every dialog it opens is collected
        ' and answered.
        Return AnswerDialogs(Sub() CallPrivate(f, "LoadSettingsToolStripMenuItem_Click", f, EventArgs.Empty))
    End Function

    <Fact>
    Public Sub UnitItemsSetLabelTraceDistanceAndDimensionTexts()
        Dim f = LoadedRoom()
        ' Each tuple holds the handler, the unit name shown, the expected trace-distance value for
        ' 15 mm, and the text expected for a 1234 mm dimension. In inches, 1234 / 25.4 = 48.5826…,
        ' shown as "48.583", and 15 / 25.4 ≈ 0.591.
        Dim items = {
            ("MmToolStripMenuItem_Click", "mm", 15D, "1234"),
            ("CmToolStripMenuItem_Click", "cm", 1.5D, "123.4"),
            ("MToolStripMenuItem_Click", "m", 0.015D, "1.234"),
            ("InchToolStripMenuItem_Click", "inch", 15D / 25.4D, "48.583")}
        Try
            For Each it In items
                ' Each round resets to mm first, so every unit is converted from the same 15 mm
                ' and 1234 mm.
                f.changeUnits("mm")
                f.TraceLinesMaxDistNUP.Value = 15
                Dim d As New _ralleRio.Form1.StDimension
                ' A dimension from (0,0) to (1234,0) has distance 1234, which the next assert
                ' checks before the units change.
                _ralleRio.Module1.BuildDimensionFromPoints(d, 0, 0, 1234, 0)
                f.ManualDimensions = {d}
                Assert.Equal(1234.0F, f.ManualDimensions(0).distance, 2)

                CallPrivate(f, it.Item1, f, EventArgs.Empty)

                Assert.Equal(_ralleRio.My.Resources.Units & " " & it.Item2, f.LabelUnits.Text)
                Assert.Equal(it.Item2, f.Label8.Text)
                Assert.Equal(CDbl(it.Item3), CDbl(f.TraceLinesMaxDistNUP.Value), 3)
                ' TraceMaxDist stays at 15 in every unit. Only the value shown in the numeric
                ' control is converted.
                Assert.Equal(15.0, CDbl(f.TraceMaxDist), 2)
                Assert.Equal(it.Item4, f.ManualDimensions(0).text)
            Next
        Finally
            f.ManualDimensions = Nothing
            f.changeUnits("mm")
            f.TraceLinesMaxDistNUP.Value = 15
        End Try
    End Sub

    <Fact>
    Public Sub LoadSettingsBringsBackWhatSaveSettingsWrote()
        Dim f = LoadedRoom()
        Dim was As Boolean = f.CheckBox6.Checked
        KeepingSettingsFile(f,
            Sub()
                Try
                    ' With no settings file, loading shows one message and leaves CheckBox6
                    ' unchanged.
                    File.Delete(f.settingsPath)
                    Assert.Single(LoadSettings(f))
                    Assert.Equal(was, f.CheckBox6.Checked)

                    ' The settings are saved in cm. CheckBox6 and the units are then changed so
                    ' that a successful load has something to restore.
                    CallPrivate(f, "CmToolStripMenuItem_Click", f, EventArgs.Empty)
                    CallPrivate(f, "SaveSettingsToolStripMenuItem_Click", f, EventArgs.Empty)
                    f.CheckBox6.Checked = Not was
                    CallPrivate(f, "MmToolStripMenuItem_Click", f, EventArgs.Empty)

                    Assert.Empty(LoadSettings(f))

                    Assert.Equal(was, f.CheckBox6.Checked)
                    Assert.Equal("cm", f.UnitsUsed)
                    ' The trace distance comes back as 1.5, which is 15 mm in cm.
                    Assert.Equal(1.5D, f.TraceLinesMaxDistNUP.Value)
                Finally
                    f.CheckBox6.Checked = was
                    f.changeUnits("mm")
                End Try
            End Sub)
    End Sub

    <Fact>
    Public Sub ABrokenSettingsFileGivesTheDefaultsAtStartAndLoadSettingsSaysSo()
        Dim f = LoadedRoom()
        KeepingSettingsFile(f,
            Sub()
                ' Eight bytes replace the settings file.
                File.WriteAllBytes(f.settingsPath, {1, 2, 3, 4, 5, 6, 7, 8})
                ' A new Form1 reads the file while it is constructed and is expected to start in
                ' mm with CheckBox1 checked.
                Using started As New _ralleRio.Form1
                    Assert.True(started.InitialSettings.succesfulRead)
                    Assert.Equal("mm", started.UnitsUsed)
                    Assert.True(started.CheckBox1.Checked)
                End Using
                Dim shown = LoadSettings(f)
                Assert.Single(shown)
                Assert.Contains("could not be read", shown(0))
            End Sub)
    End Sub

    <Fact>
    Public Sub ClosingTheWindowSavesTheSettings()
        Dim f = LoadedRoom()
        Dim was As Boolean = f.CheckBox6.Checked
        KeepingSettingsFile(f,
            Sub()
                Try
                    File.Delete(f.settingsPath)
                    f.CheckBox6.Checked = Not was
                    ' A user close that is not cancelled writes the settings without showing any
                    ' dialog. The check box is then reset, so only the load can bring back the
                    ' changed value.
                    Assert.Empty(AnswerDialogs(Sub() CallPrivate(f, "Form1_FormClosing", f, New FormClosingEventArgs(CloseReason.UserClosing, False))))
                    f.CheckBox6.Checked = was

                    Assert.Empty(LoadSettings(f))

                    Assert.Equal(Not was, f.CheckBox6.Checked)
                Finally
                    f.CheckBox6.Checked = was
                End Try
            End Sub)
    End Sub

    <Fact>
    Public Sub EachLanguageTakesMenuAndMessagesFromItsSatellite()
        ' Resources read with the invariant culture give the English baseline. Each listed culture
        ' must supply non-empty texts that differ from it.
        Dim english As New ComponentResourceManager(GetType(_ralleRio.Form1))
        Dim englishFile = english.GetString("FileToolStripMenuItem.Text", CultureInfo.InvariantCulture)
        Dim englishUnits = _ralleRio.My.Resources.ResourceManager.GetString("Units", CultureInfo.InvariantCulture)
        Dim ui = Thread.CurrentThread.CurrentUICulture
        Try
            For Each name In {"el-GR", "fr-FR", "it-IT", "de-DE"}
                ' My.Resources reads through the current UI culture, which the Finally puts back
                ' for the tests that follow.
                Thread.CurrentThread.CurrentUICulture = New CultureInfo(name)
                Dim fileText = New ComponentResourceManager(GetType(_ralleRio.Form1)).GetString("FileToolStripMenuItem.Text")
                Assert.False(String.IsNullOrEmpty(fileText), name)
                Assert.NotEqual(englishFile, fileText)
                Assert.False(String.IsNullOrEmpty(_ralleRio.My.Resources.Units), name)
                Assert.NotEqual(englishUnits, _ralleRio.My.Resources.Units)
            Next
        Finally
            Thread.CurrentThread.CurrentUICulture = ui
        End Try
    End Sub

    <Fact>
    Public Sub ReleaseNotesShowEveryNote()
        Using frm As New _ralleRio.FormReleasesOverview
            ' The Load handler is called directly, without showing the form. It must put every
            ' release-notes resource into the rich text box.
            CallPrivate(frm, "FormReleasesOverview_Load", frm, EventArgs.Empty)
            For Each note In {_ralleRio.My.Resources.ReleaseNotes, _ralleRio.My.Resources.ReleaseNotes250408, _ralleRio.My.Resources.ReleaseNotes250410,
                              _ralleRio.My.Resources.ReleaseNotes250411, _ralleRio.My.Resources.ReleaseNotes250412, _ralleRio.My.Resources.ReleaseNotes250415,
                              _ralleRio.My.Resources.ReleaseNotes250417}
                Assert.Contains(note, frm.RichTextBox1.Text)
            Next
        End Using
    End Sub

End Class
