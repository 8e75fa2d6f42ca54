''' <summary>
''' Keeps step 2's entries so they survive moving back and forth between steps.
''' </summary>
Public Structure merkerAssi2

    Dim blReorg As Boolean
    Dim tbxSplanText As String
    Dim tbxSuperbaseText As String
    Dim tbxMasterschool As String

    ''' <summary>
    ''' On the first visit the strings are Nothing, so the boxes stay empty and rbtDEL stays
    ''' unchecked.
    ''' </summary>
    Sub Apt_SetProp(ByRef obj_assi2 As Assi2)
        obj_assi2.tbxsb30.Text = tbxSuperbaseText
        obj_assi2.tbxSplan.Text = tbxSplanText
        obj_assi2.TextBox1.Text = tbxMasterschool
        obj_assi2.rbtDEL.Checked = blReorg

    End Sub
    Sub Apt_GetProp(ByRef obj_assi2 As Assi2)
        tbxSuperbaseText = obj_assi2.tbxsb30.Text
        tbxSplanText = obj_assi2.tbxSplan.Text
        tbxMasterschool = obj_assi2.TextBox1.Text
        blReorg = obj_assi2.rbtDEL.Checked
    End Sub
End Structure

''' <summary>
''' Keeps the checkbox choices of step 3, which is shown on form Assi4.
''' </summary>
Public Structure merkerAssi4

    Dim blArchiv As Boolean ''keine Keybindungen zum Archiv in der Zieldatenbank
    Dim blStammdaten As Boolean
    Dim blOrtsnamenTrennen As Boolean
    Dim blZeugnisse As Boolean
    Dim blVertretung As Boolean
    Dim blAbteilung As Boolean
    Dim blPersonal As Boolean

    ''' <summary>
    ''' Writes every choice read in Apt_GetProp back to the form.
    ''' </summary>
    Sub Apt_SetProp(ByRef obj_assi2 As Assi4)
        obj_assi2.cbxStammdaten.Checked = blStammdaten
        obj_assi2.CheckBoxOrtsnamenTrennen.Checked = blOrtsnamenTrennen
        obj_assi2.cbxAbteilungen.Checked = blAbteilung
        obj_assi2.cbxLehrer.Checked = blPersonal
        obj_assi2.cbxVertretung1.Checked = blVertretung
        obj_assi2.CheckBox21.Checked = blZeugnisse
        obj_assi2.CheckBox31.Checked = blArchiv
    End Sub
    Sub Apt_GetProp(ByRef obj_assi2 As Assi4)
        blStammdaten = obj_assi2.cbxStammdaten.Checked
        blOrtsnamenTrennen = obj_assi2.CheckBoxOrtsnamenTrennen.Checked
        blZeugnisse = obj_assi2.CheckBox21.Checked
        blArchiv = obj_assi2.CheckBox31.Checked ''keine Keybindungen zum Archiv in der Zieldatenbank
        blVertretung = obj_assi2.cbxVertretung1.Checked
        blAbteilung = obj_assi2.cbxAbteilungen.Checked
        blPersonal = obj_assi2.cbxLehrer.Checked


    End Sub
End Structure

''' <summary>
''' Step 1 (Assi1) and the last step (Assi3) have no entries to keep.
''' </summary>
Public Class merkerAssi1
End Class

Public Class merkerAssi3
End Class
