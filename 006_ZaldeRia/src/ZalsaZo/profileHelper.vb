' Converts style names stored as strings into System.Drawing enum values, and produces random
' colours for new graph definitions. Each lookup compares the input against fixed names and falls
' through to the end of the function when none matches. A VB function that ends without Return
' yields its return type's default, so unmatched or Nothing input gives the enum's zero value. One
' shared Random instance serves every colour request, so repeated calls draw from a single
' sequence.
Option Explicit On
Imports System.Drawing
Imports System.Drawing.Drawing2D

Namespace ZalsaZo

    Module profileHelper
        Private _rand As New System.Random()

        ''' <summary>
        ''' An unmatched name returns DashStyle value 0, which is Solid, so unknown line types draw
        ''' solid.
        ''' </summary>
        Public Function getDashStyle(ByVal dashString As String) As DashStyle
            Try
                If dashString = "Solid" Then
                    Return System.Drawing.Drawing2D.DashStyle.Solid
                End If
                If dashString = "Dash" Then
                    Return System.Drawing.Drawing2D.DashStyle.Dash
                End If
                If dashString = "Dot" Then
                    Return System.Drawing.Drawing2D.DashStyle.Dot
                End If
                If dashString = "DashDot" Then
                    Return System.Drawing.Drawing2D.DashStyle.DashDot
                End If
                If dashString = "DashDotDot" Then
                    Return System.Drawing.Drawing2D.DashStyle.DashDotDot
                End If
            Catch ex As Exception
            End Try
        End Function

        ''' <summary>
        ''' An unmatched name returns the fillType member whose value is 0.
        ''' </summary>
        Public Function getFillStyle(ByVal fillString As String) As fillType
            Try
                If fillString = "Solid" Then
                    Return fillType.Solid
                End If
                If fillString = "None" Then
                    Return fillType.None
                End If
                If fillString = "Hatch" Then
                    Return fillType.Hatch
                End If
                If fillString = "Gradient" Then
                    Return fillType.Gradient
                End If
            Catch ex As Exception
            End Try
        End Function

        ''' <summary>
        ''' An unmatched name returns HatchStyle value 0, which is Horizontal.
        ''' </summary>
        Public Function getHatchStyle(ByVal hatchString As String) As Drawing.Drawing2D.HatchStyle
            Try
                If hatchString = "Horizontal" Then
                    Return Drawing.Drawing2D.HatchStyle.Horizontal
                End If
                If hatchString = "Vertical" Then
                    Return Drawing.Drawing2D.HatchStyle.Vertical
                End If
                If hatchString = "ForwardDiagonal" Then
                    Return Drawing.Drawing2D.HatchStyle.ForwardDiagonal
                End If
                If hatchString = "BackwardDiagonal" Then
                    Return Drawing.Drawing2D.HatchStyle.BackwardDiagonal
                End If
                If hatchString = "Cross" Then
                    Return Drawing.Drawing2D.HatchStyle.Cross
                End If
                If hatchString = "DiagonalCross" Then
                    Return Drawing.Drawing2D.HatchStyle.DiagonalCross
                End If
            Catch ex As Exception
            End Try
        End Function

        ''' <summary>
        ''' An unmatched name returns LinearGradientMode value 0, which is Horizontal.
        ''' </summary>
        Public Function getGradientStyle(ByVal gradientString As String) As LinearGradientMode
            Try
                If gradientString = "Horizontal" Then
                    Return System.Drawing.Drawing2D.LinearGradientMode.Horizontal
                End If
                If gradientString = "Vertical" Then
                    Return System.Drawing.Drawing2D.LinearGradientMode.Vertical
                End If
                If gradientString = "ForwardDiagonal" Then
                    Return System.Drawing.Drawing2D.LinearGradientMode.ForwardDiagonal
                End If
                If gradientString = "BackwardDiagonal" Then
                    Return System.Drawing.Drawing2D.LinearGradientMode.BackwardDiagonal
                End If
            Catch ex As Exception
            End Try
        End Function

        ''' <summary>
        ''' An unmatched name returns the symbolType member whose value is 0.
        ''' </summary>
        Public Function getSymbolType(ByVal symbolString As String) As symbolType
            Try
                If symbolString = "Circle" Then
                    Return symbolType.Circle
                End If
                If symbolString = "Diamond" Then
                    Return symbolType.Diamond
                End If
                If symbolString = "Plus" Then
                    Return symbolType.Plus
                End If
                If symbolString = "Square" Then
                    Return symbolType.Square
                End If
                If symbolString = "Star" Then
                    Return symbolType.Star
                End If
                If symbolString = "Triangle" Then
                    Return symbolType.Triangle
                End If
                If symbolString = "TriangleDown" Then
                    Return symbolType.TriangleDown
                End If
                If symbolString = "XCross" Then
                    Return symbolType.XCross
                End If
            Catch ex As Exception
            End Try
        End Function

        ''' <summary>
        ''' Splits a comma-separated list and trims each word, so "Bold, Italic" gives Bold Xor
        ''' Italic, both flags set. Xor toggles flags, so a repeated word cancels out: "Bold, Bold"
        ''' gives Regular. Regular is 0 and changes nothing, unknown words are ignored, and an empty
        ''' string gives Regular.
        ''' </summary>
        Public Function getFontStyle(ByVal fontString As String) As FontStyle
            Try
                Dim fontArray() As String = Split(fontString, ",")
                Dim word As String
                Dim font As FontStyle
                For Each word In fontArray
                    If Trim(word) = "Regular" Then
                        font = font Xor FontStyle.Regular
                        Continue For
                    End If
                    If Trim(word) = "Bold" Then
                        font = font Xor FontStyle.Bold
                        Continue For
                    End If
                    If Trim(word) = "Italic" Then
                        font = font Xor FontStyle.Italic
                        Continue For
                    End If
                    If Trim(word) = "Strikeout" Then
                        font = font Xor FontStyle.Strikeout
                        Continue For
                    End If
                    If Trim(word) = "Underline" Then
                        font = font Xor FontStyle.Underline
                    End If
                Next word
                Return font
            Catch ex As Exception
            End Try
        End Function

        ''' <summary>
        ''' An unmatched name returns GraphicsUnit value 0, which is World.
        ''' </summary>
        Public Function getGraphicsUnit(ByVal unitString As String) As GraphicsUnit
            Try
                If unitString = "Display" Then
                    Return GraphicsUnit.Display
                End If
                If unitString = "Document" Then
                    Return GraphicsUnit.Document
                End If
                If unitString = "Inch" Then
                    Return GraphicsUnit.Inch
                End If
                If unitString = "Millimeter" Then
                    Return GraphicsUnit.Millimeter
                End If
                If unitString = "Pixel" Then
                    Return GraphicsUnit.Pixel
                End If
                If unitString = "Point" Then
                    Return GraphicsUnit.Point
                End If
                If unitString = "World" Then
                    Return GraphicsUnit.World
                End If
            Catch ex As Exception
            End Try
        End Function

        ''' <summary>
        ''' NextBytes fills three bytes used as red, green and blue. The three-argument FromArgb
        ''' sets alpha to 255, so the result is opaque: bytes 200, 30, 90 give opaque (200, 30, 90).
        ''' If an exception occurs, the default Color.Empty is returned.
        ''' </summary>
        Public Function GetRandomColor() As Color
            Try
                Dim colors(2) As Byte
                ' Create three random numbers
                _rand.NextBytes(colors)

                ' Create a random color
                Return Color.FromArgb(CInt(colors(0)), CInt(colors(1)), CInt(colors(2)))
            Catch ex As Exception

            End Try
        End Function

    End Module
End Namespace
