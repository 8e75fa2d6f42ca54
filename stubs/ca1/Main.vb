' Stand-in for the installation's cleanup program ca1.exe, which the program starts from its own
' folder whenever its window closes. It has nothing to clean up here: it does nothing and exits.
Module Main
    Sub Main()
    End Sub
End Module
