' Stand-in for ComponentOne's C1Button: an ordinary Windows Forms button.
Namespace C1.Win.C1Input
    Public Class C1Button
        Inherits Button
    End Class
End Namespace
