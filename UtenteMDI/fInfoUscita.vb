' Declares the fInfoUscita class with strict typing on and no members of its own.
Option Strict On

Public Class fInfoUscita

End Class
