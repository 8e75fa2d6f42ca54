Public Class StartTests

    <Fact>
    Public Sub MainFormOpensWithTheShippedValueLists()
        Ui.Messages.Clear()
        Dim form As New MasterForm
        Ui.Drive(Sub() form.Show(), Sub(f) Return)
        Dim lists As DataSet = Ui.GetField(form, "m_DS_Referenzlisten")
        form.Dispose()

        Assert.Empty(Ui.Messages)
        Assert.Equal("SVP-BW 1.0 S-Plan-Export", form.Text)
        Assert.True(lists.Tables("SVN_SD_WERTELISTE").Select("WL_WT_WERTE_TYP_ID = '24'").Length > 0)
        Assert.True(lists.Tables("SVN_SD_STAATSANGEH").Rows.Count > 0)
    End Sub
End Class
