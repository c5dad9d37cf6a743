' Declares, inside DrawPlate, a structure that pairs a message string with a Point position.
Option Strict On
Imports System.Drawing.Drawing2D
Imports MilaBex.MilaBexFileOperations



Partial Public Class DrawPlate

    Inherits FillGraphicData

    Public Structure CommentMessage
        Public Message As String
        Public Position As Point
    End Structure

End Class
