' Adds to LugBase a nested delegate type for argument-free callbacks returning nothing.
Imports devDept.Eyeshot.Entities
Imports ZalsaDex

Partial Public MustInherit Class LugBase
    Inherits WPFNotificationsBase
    Implements IUserInput, ILugBase, IShackle

    Public Delegate Sub DelegateRaiseModelUpdated()

End Class
