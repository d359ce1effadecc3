' Stand-in for PG5's program Spm52.exe (the PG5 project manager). NGTrace2 never starts it: Edit
' Settings finds an installed PG5 by this file in the folder its PG5Global.ini names (AppsDir) and
' reads only its file version (2.1.100.0, set in Spm52.vbproj). It does nothing when started.
Module Spm52

    Sub Main()
    End Sub

End Module
