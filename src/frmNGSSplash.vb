Option Strict Off
Option Explicit On

''' <summary>
''' The start-up splash shown by modFU.Main for a few seconds: a picture (blank), the product
''' name and the version, which Main fills in.
''' </summary>
Friend Class frmNGSSplash
    Inherits System.Windows.Forms.Form
End Class
