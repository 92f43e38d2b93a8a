' Takes everything from A716_CC_Fig30_3_4_30to45Deg and adds nothing.
Imports ZalsaDex

<Serializable()>
Public Class A722_CC_Fig30_3_4_30to45Deg
    Inherits A716_CC_Fig30_3_4_30to45Deg

End Class
