''' <summary>The main window as the program opens it, and its own buttons.</summary>
Public Class MainWindowTests
    Implements IDisposable

    ''' <summary>
    ''' xUnit builds a new instance per test, so each test gets its own window, disposed in Dispose.
    ''' </summary>
    Private ReadOnly form As New MasterForm

    Public Sub New()
        Ui.Messages.Clear()
        ' Shown under Drive so a message box at start is recorded and closed instead of blocking.
        Ui.Drive(Sub() form.Show(), Sub(f) Return)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        form.Dispose()
    End Sub

    <Fact>
    Public Sub OpensWithTheShippedValueLists()
        Dim lists As DataSet = Ui.GetField(form, "m_DS_Referenzlisten")
        Assert.Empty(Ui.Messages)
        Assert.Equal("SVP-BW 1.0 S-Plan-Export", form.Text)
        Assert.True(lists.Tables("SVN_SD_WERTELISTE").Select("WL_WT_WERTE_TYP_ID = '24'").Length > 0)
        Assert.True(lists.Tables("SVN_SD_STAATSANGEH").Rows.Count > 0)
    End Sub

    <Fact>
    Public Sub ProtokolleSaysWhenThereAreNone()
        ' Both protocol files are deleted first so the button finds neither and shows its two
        ' notes, in this order.
        IO.File.Delete(IO.Path.Combine(Application.StartupPath, "ProtokollFehler.txt"))
        IO.File.Delete(IO.Path.Combine(Application.StartupPath, "ProtokollInfo.txt"))
        Ui.Drive(Sub() form.ButtonProtokolle.PerformClick(), Sub(f) Return)
        Assert.Equal({"Es sind keine Fehler aufgetreten.", "Es gibt keine weiterführenden Informationen"}, Ui.Messages)
    End Sub

    <Fact>
    Public Sub ProgrammBeendenClosesAndStartsTheCleanupWithoutError()
        ' Closing disposes the window and starts the cleanup program from the program's folder; no
        ' message box may appear.
        Ui.Drive(Sub() form.ButtonClosePRG.PerformClick(), Sub(f) Return)
        Assert.True(form.IsDisposed)
        Assert.Empty(Ui.Messages)
    End Sub
End Class
