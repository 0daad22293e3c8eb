' Stand-in for the geocoding web service (maps.googleapis.com), which can't be had here. It serves
' HTTP on 127.0.0.1 and GeocodeApp reaches it through http_proxy, its URL unchanged:
'   mono Geocoder.exe <port> <address file>
' Each line of the address file is an address as a person writes it, a tab, the latitude, a tab,
' the longitude. A geocode request whose address is on a line gets that line's coordinates, status
' "OK"; any other gets no result, status "ZERO_RESULTS".
Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Text
Imports System.Text.RegularExpressions

Module Geocoder

    ' The service's JSON layout as far as Form1's CodeTanks reads it: one key a line, and the
    ' location object opened by the 13th "{", after nine address components and the geometry.
    Private Const Found As String = "{
   ""results"" : [
      {
         ""address_components"" : [
COMPONENTS
         ],
         ""geometry"" : {
            ""location"" : {
               ""lat"" : LAT,
               ""lng"" : LNG
            },
            ""location_type"" : ""ROOFTOP"",
            ""viewport"" : {
               ""northeast"" : {
                  ""lat"" : LAT,
                  ""lng"" : LNG
               },
               ""southwest"" : {
                  ""lat"" : LAT,
                  ""lng"" : LNG
               }
            }
         },
         ""types"" : [ ""street_address"" ]
      }
   ],
   ""status"" : ""OK""
}
"

    Private Const NotFound As String = "{
   ""results"" : [],
   ""status"" : ""ZERO_RESULTS""
}
"

    Private ReadOnly ComponentTypes As String() = {"street_number", "route", "subpremise", "locality", "administrative_area_level_3",
        "administrative_area_level_2", "administrative_area_level_1", "country", "postal_code"}

    Sub Main(ByVal args As String())
        Dim places As New Dictionary(Of String, String())
        For Each line As String In File.ReadAllLines(args(1))
            Dim fields As String() = line.Split(ControlChars.Tab)
            If fields.Length = 3 Then places(Plain(fields(0))) = fields
        Next
        Dim listener As New TcpListener(IPAddress.Loopback, Integer.Parse(args(0)))
        listener.Start()
        Console.WriteLine("Geocoder listening on 127.0.0.1:" & args(0))
        Do
            Using client As TcpClient = listener.AcceptTcpClient(), stream As NetworkStream = client.GetStream()
                Dim reader As New StreamReader(stream, Encoding.ASCII)
                ' GET http://maps.googleapis.com/maps/api/geocode/json?sensor=false&address=... HTTP/1.1
                Dim target As String = reader.ReadLine().Split(" "c)(1)
                While reader.ReadLine() <> ""
                End While
                Dim place As String() = Nothing
                places.TryGetValue(Plain(Asked(target)), place)
                Dim body As Byte() = Encoding.UTF8.GetBytes(If(place Is Nothing, NotFound, Located(place)))
                Dim head As Byte() = Encoding.ASCII.GetBytes("HTTP/1.1 200 OK" & vbCrLf & "Content-Type: application/json; charset=UTF-8" & vbCrLf &
                    "Content-Length: " & body.Length & vbCrLf & "Connection: close" & vbCrLf & vbCrLf)
                stream.Write(head, 0, head.Length)
                stream.Write(body, 0, body.Length)
            End Using
        Loop
    End Sub

    ''' <summary>
    ''' The URL-decoded address parameter of the request target, "+" read as a space.
    ''' </summary>
    Private Function Asked(ByVal target As String) As String
        For Each pair As String In target.Substring(target.IndexOf("?"c) + 1).Split("&"c)
            If pair.StartsWith("address=") Then Return Uri.UnescapeDataString(pair.Substring(8).Replace("+", " "))
        Next
        Return ""
    End Function

    ''' <summary>
    ''' An address as it is compared: case and spaces do not count.
    ''' </summary>
    Private Function Plain(ByVal address As String) As String
        Return Regex.Replace(address, "\s", "").ToUpperInvariant()
    End Function

    Private Function Located(ByVal place As String()) As String
        Dim components As String = String.Join("," & vbLf, ComponentTypes.Select(Function(kind) "            {" & vbLf &
            "               ""types"" : [ """ & kind & """ ]" & vbLf & "            }"))
        Return Found.Replace("COMPONENTS", components).Replace("LAT", place(1).Trim()).Replace("LNG", place(2).Trim())
    End Function
End Module
