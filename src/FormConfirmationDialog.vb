' Declares an empty public class, compiled with strict typing and required variable declarations.
Option Strict On
Option Explicit On

Public Class FormConfirmationDialog

End Class
