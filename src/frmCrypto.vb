''' <summary>
''' Declares the form class, which holds no members in this code.
''' </summary>
Public Class frmCrypto

End Class
