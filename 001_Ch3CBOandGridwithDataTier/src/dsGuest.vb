Option Strict Off
Option Explicit On

'The typed dataset that ToGuests fills through daGuest: the same Guests table
'as the other program's dsGuests.
Public Class dsGuest
    Inherits Ch3_Grid_V1.dsGuests
End Class
