Option Compare Text
Option Explicit On
Option Strict On

Imports System
Imports System.Drawing

Module RectangleExtension

    ''' <summary>
    ''' Calculate distance between two point
    ''' </summary>
    ''' <param name="base">The base of caculate</param>
    ''' <returns>The result of distance calc</returns>
    Public Function Distance(ByVal base As Rectangle) As Double
        ' The diagonal is rounded to a whole number by CInt. For example, a 3 by 4 rectangle gives
        ' 5.
        Return CInt(Math.Sqrt(Math.Pow(base.Width, 2) + Math.Pow(base.Height, 2)))
    End Function

End Module
