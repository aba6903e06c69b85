Option Strict On
Option Explicit On

Partial Class _Default
End Class
