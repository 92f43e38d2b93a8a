' Takes everything from A716_CC_Fig30_3_7 and adds no members.
Imports ZalsaDex
Imports ZalsaDex.Extensions

<Serializable()>
Public Class A722_CC_Fig30_3_7
    Inherits A716_CC_Fig30_3_7

End Class
