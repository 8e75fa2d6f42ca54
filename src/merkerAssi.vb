''' <summary>
''' Holds the entries of the wizard forms Assi2 and Assi4 so they can be written back when a form is
''' shown again. Apt_GetProp copies the current control states into the fields, and Apt_SetProp
''' pushes the fields back into the same controls. The wizard reads before leaving a step and writes
''' before showing it. merkerAssi2 keeps three text box texts and the rbtDEL state, and merkerAssi4
''' keeps seven check box flags. As value types, these keep changes only when the methods run on a
''' stored field or variable, not on a copy. Until the first read, every flag is False and every
''' text is Nothing.
''' </summary>
Public Structure merkerAssi2

    Dim blReorg As Boolean
    Dim tbxSplanText As String
    Dim tbxSuperbaseText As String
    Dim tbxMasterschool As String

    Sub Apt_SetProp(ByRef obj_assi2 As Assi2)
        obj_assi2.tbxsb30.Text = tbxSuperbaseText
        obj_assi2.tbxSplan.Text = tbxSplanText
        obj_assi2.tbxMasterschool.Text = tbxMasterschool
        obj_assi2.rbtDEL.Checked = blReorg

    End Sub
    Sub Apt_GetProp(ByRef obj_assi2 As Assi2)
        tbxSuperbaseText = obj_assi2.tbxsb30.Text
        tbxSplanText = obj_assi2.tbxSplan.Text
        tbxMasterschool = obj_assi2.tbxMasterschool.Text
        blReorg = obj_assi2.rbtDEL.Checked
    End Sub
End Structure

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
    Sub Apt_SetProp(ByRef obj_assi4 As Assi4)
        obj_assi4.cbxStammdaten.Checked = blStammdaten
        obj_assi4.CheckBoxOrtsnamenTrennen.Checked = blOrtsnamenTrennen
        obj_assi4.cbxAbteilungen.Checked = blAbteilung
        obj_assi4.cbxLehrer.Checked = blPersonal
        obj_assi4.cbxVertretung1.Checked = blVertretung
        obj_assi4.cbxZeugnisse.Checked = blZeugnisse
        obj_assi4.cbxArchiv.Checked = blArchiv
    End Sub
    Sub Apt_GetProp(ByRef obj_assi4 As Assi4)
        blStammdaten = obj_assi4.cbxStammdaten.Checked
        blOrtsnamenTrennen = obj_assi4.CheckBoxOrtsnamenTrennen.Checked
        blZeugnisse = obj_assi4.cbxZeugnisse.Checked
        blArchiv = obj_assi4.cbxArchiv.Checked ''keine Keybindungen zum Archiv in der Zieldatenbank
        blVertretung = obj_assi4.cbxVertretung1.Checked
        blAbteilung = obj_assi4.cbxAbteilungen.Checked
        blPersonal = obj_assi4.cbxLehrer.Checked


    End Sub
End Structure

''' <summary>
''' Step 1 (Assi1) and the last step (Assi3) have no entries to keep.
''' </summary>
Public Class merkerAssi1
End Class

Public Class merkerAssi3
End Class
