' The declaration part of the code-behind that makes the class public, as the compiled page
' ASP.Agentslist that inherits it is public.
Partial Public Class Agentslist
End Class
