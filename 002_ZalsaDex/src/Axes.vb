''' <summary>
''' Numbers the axes X, Y and Z as 0, 1 and 2. The names x_ and b share X's value, n shares Y's
''' value, and r shares Z's value.
''' </summary>
Public Enum Axes
    X = 0
    Y = 1
    Z = 2
    x_ = X
    b = X
    n = Y
    r = Z
End Enum
