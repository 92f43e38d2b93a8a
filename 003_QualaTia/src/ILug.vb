' Holds the currently selected lug configuration as an ILugBase.
Imports devDept.Eyeshot
Imports devDept.Geometry
Imports ZalsaDex

Public Interface ILug
	Property SelectedLug As ILugBase


End Interface
