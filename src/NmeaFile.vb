' Reads an NMEA text file once, in the constructor, and keeps the positions found in GGA and RMC
' sentences, in file order, as a list of coordinates. Reading stops at the first line that is too
' short or does not begin with "$". Lines with any other message type, or whose fields fail to
' parse, are skipped.
Option Compare Text
Imports System.Globalization

Public Class NmeaFile
    Public Const FileExtension As String = ".nmea"
    Private Const NMEA_ID As String = "$"

    Private Const MESSAGE_GGA As String = "GPGGA"
    Private Const MESSAGE_RMC As String = "GPRMC"

    Public ReadOnly Property CoordinateList As List(Of GeoCoordinate)
        Get
            Return Me.mCoordinateList
        End Get
    End Property

    Public ReadOnly Property CoordinatesBounds As Gps.GeoBounds
        Get
            ' A new GeoBounds is built from the current list on every read, and CoordinateList
            ' hands out the stored list itself.
            Return New Gps.GeoBounds(CoordinateList)
        End Get
    End Property

    ' Info
    Private mCoordinateList As New List(Of GeoCoordinate)
    Public Name As String = String.Empty
    Public Path As String = String.Empty


    ' Instanciation
    Public Sub New(FileName As String)
        Path = FileName
        Name = System.IO.Path.GetFileNameWithoutExtension(FileName)
        mCoordinateList.Clear()

        Dim fileReader As New System.IO.StreamReader((New System.IO.FileStream(FileName, System.IO.FileMode.Open, IO.FileAccess.Read)))

        While Not fileReader.EndOfStream
            Dim line As String = fileReader.ReadLine

            ' Il faut une longueur minimale pour que la décomposition soit possible
            If line.Length < 7 Then
                ' Exit While ends the whole read, so any lines after the first short line are
                ' never looked at.
                Exit While
            End If

            ' Vérification de l'ID début de ligne
            If Not line.Substring(0, NMEA_ID.Length).Equals(NMEA_ID) Then
                Exit While
            End If

            ' Décomposition de données et initialisation des points de la liste
            Dim nmeaMessage As String = line.Substring(1, line.Length - 6)
            Dim fields() As String = nmeaMessage.Split(","c)

            ' A missing field or non-numeric text throws here, and the empty Catch drops that line
            ' without adding a point.
            Try
                ' Format des coordonnées GPGGA
                Dim coordinate As GeoCoordinate = Nothing
                If fields(0).Equals(MESSAGE_GGA) Then
                    ' Worked example with latitude "4807.038" and longitude "01131.000": 48 +
                    ' 7.038/60 gives 48.1173, and 11 + 31/60 gives 11.5167.
                    coordinate.Latitude = Convert.ToSingle(fields(2).Substring(0, 2))
                    coordinate.Latitude += Convert.ToSingle(fields(2).Substring(2), CultureInfo.InvariantCulture) / 60.0F ' Conversion en degrés
                    coordinate.Longitude = Convert.ToSingle(fields(4).Substring(0, 3))
                    coordinate.Longitude += Convert.ToSingle(fields(4).Substring(3), CultureInfo.InvariantCulture) / 60.0F
                    ' South and west follow each value and make it negative.
                    If fields(3).Equals("S") Then coordinate.Latitude = -coordinate.Latitude
                    If fields(5).Equals("W") Then coordinate.Longitude = -coordinate.Longitude
                ElseIf fields(0).Equals(MESSAGE_RMC) Then
                    ' RMC carries one more field before the position than GGA, so each index here
                    ' is one higher.
                    coordinate.Latitude = Convert.ToSingle(fields(3).Substring(0, 2))
                    coordinate.Latitude += Convert.ToSingle(fields(3).Substring(2), CultureInfo.InvariantCulture) / 60.0F ' Conversion en degrés
                    coordinate.Longitude = Convert.ToSingle(fields(5).Substring(0, 3))
                    coordinate.Longitude += Convert.ToSingle(fields(5).Substring(3), CultureInfo.InvariantCulture) / 60.0F
                    If fields(4).Equals("S") Then coordinate.Latitude = -coordinate.Latitude
                    If fields(6).Equals("W") Then coordinate.Longitude = -coordinate.Longitude
                Else
                    Continue While
                End If

                mCoordinateList.Add(coordinate)

            Catch ex As Exception
            End Try

        End While

        fileReader.Close()
    End Sub

End Class
