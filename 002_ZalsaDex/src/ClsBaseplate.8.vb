Imports ZalsaDex.PublicUnits

Partial Public Class ClsBaseplate
    Inherits ClsSupportBase
    Implements IUserInput, IStackWeight, IWindArea, IInputEcho

End Class
