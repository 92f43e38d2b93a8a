''' <summary>
''' The lug data a shackle check reads.
''' </summary>
Public Interface IShackle
    Property Radius As ZalsaDex.Units.Length
    Property T As ZalsaDex.Units.Length
    Property DhValue As Double
    Property TcValue As Double
    Property Loads As ZalsaDex.ClsPtLoad_Collection
End Interface
