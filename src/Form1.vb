' Geocodes tank addresses read from a database through the IBMDA400 OLE DB provider and writes the
' coordinates back to the same table. A click on the code button saves the System and Datalib
' settings, then runs GetData and SaveData in that order. GetData reads each tank on the entered
' route whose latitude and longitude are both zero and whose CTCNO is not 19. It sends each
' address to the Google geocoding service through CodeTanks and collects account, sequence and
' coordinates in the tanks table of Data. SaveData then updates the collected rows. The methods
' share form fields: gaddr carries the request URL in, lat and lng carry results out, con and cmd
' serve both database methods, and success tells the click handler whether to report.
Imports System.IO
Imports System.Net
Imports System.Text.ASCIIEncoding

Public Class Form1

    ''' <summary>
    ''' Coordinates from the last CodeTanks call, kept as text; GetData copies them into the tanks
    ''' row right after each call.
    ''' </summary>
    Dim lat As String
    Dim lng As String
    Dim saddr As String = "http://maps.google.com/maps/geo?&output=csv&file=api&v=2&key=YOUR_API_KEY&q=" 'Deprecated
    ''' <summary>
    ''' Base address for the JSON geocoding request; GetData appends the encoded address to it.
    ''' </summary>
    Dim saddr2 As String = "http://maps.googleapis.com/maps/api/geocode/json?sensor=false&address="
    ''' <summary>
    ''' Full request URL for the current tank, set by GetData just before it calls CodeTanks, which
    ''' reads it.
    ''' </summary>
    Dim gaddr As String
    ''' <summary>
    ''' Shared by GetData and SaveData; each sets the connection string from the saved settings
    ''' before using it.
    ''' </summary>
    Dim cmd As New OleDb.OleDbCommand
    Dim dr As OleDb.OleDbDataReader
    Dim con As New OleDb.OleDbConnection
    Dim test2 As String
    ''' <summary>
    ''' Set by SaveData on every call and read by ButtonCode_Click to decide whether to show the
    ''' success message.
    ''' </summary>
    Dim success As Boolean = False
    Dim latString As String
    Dim lngString As String
    ''' <summary>
    ''' The response split on "{" and the chosen piece split on ","; data2 holds the latitude part
    ''' at index 0 and the longitude part at index 1.
    ''' </summary>
    Dim data1 As String()
    Dim data2 As String()

    ''' <summary>
    ''' Stores the current System and Datalib boxes in the user settings before closing, so
    ''' Form1_Load shows them next time.
    ''' </summary>
    Private Sub ButtonQuit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonQuit.Click
        With My.Settings
            .System = TextSystem.Text
            .Datalib = TextDatalib.Text
            .Save()
        End With
        Me.Dispose()
    End Sub

    Private Sub ButtonCode_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonCode.Click
        Try
            ' An empty route stops here with a prompt, so from this handler GetData runs only with
            ' a route and uses the route-filtered queries.
            If TextBoxRoute.Text <> Nothing Then
                With My.Settings
                    .Datalib = TextDatalib.Text
                    .System = TextSystem.Text
                End With
                ' Saved first because GetData and SaveData build the connection string from
                ' My.Settings, not from the boxes.
                My.Settings.Save()
                GetData()
                SaveData()
                If success = True Then
                    MessageBox.Show("Tanks Successfully Coded", "Tanks Coded", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
            Else
                MessageBox.Show("Enter a route then try again", "Route Required", MessageBoxButtons.OK)
            End If
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Restores the system and library last saved by either button.
    ''' </summary>
    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        With My.Settings
            TextSystem.Text = .System
            TextDatalib.Text = .Datalib
        End With
        LabelStatus.Text = "Ready"
    End Sub

    ''' <summary>
    ''' Counts the matching tanks to size the progress bar, then reads them one by one, geocoding
    ''' each through CodeTanks and adding a row to the tanks table. An error shows a message box and
    ''' ends the read, leaving the rows added so far for SaveData.
    ''' </summary>
    Private Sub GetData()
        Try
            Dim tanks As Integer
            Dim scmd As String = Nothing
            Dim ccmd As String = Nothing
            con.ConnectionString = "Provider=IBMDA400;Data Source=" & My.Settings.System & ";Default Collection=" & My.Settings.Datalib
            ' Only the tanks that this click reads go to SaveData; those still uncoded are read again.
            Data.Tables("tanks").Clear()
            ' The count and the select use the same filter, so the count matches the rows the loop
            ' reads.
            If TextBoxRoute.Text = Nothing Then
                ccmd = "SELECT count(*) FROM u7cstnk where ctlat = 0 and ctlong = 0 and ctcno <> 19"
                scmd = "SELECT CTCNO, CTSEQ, CTTAD1, CTTAD2, CTCITY, CTST, CTTZP1 FROM u7cstnk where ctlat = 0 and ctcno <> 19 and ctlong = 0"
            ElseIf TextBoxRoute.Text <> Nothing Then
                ccmd = "SELECT count(*) FROM u7cstnk where ctlat = 0 and ctlong = 0 and ctcno <> 19 and CTROUT = ?"
                scmd = "SELECT CTCNO, CTSEQ, CTTAD1, CTTAD2, CTCITY, CTST, CTTZP1 FROM u7cstnk where ctlat = 0 and ctlong = 0 and ctcno <> 19 and CTROUT = ?"

            End If
            cmd.Connection = con
            cmd.CommandText = ccmd
            ' OLE DB fills ? placeholders by position, so the single route parameter binds to
            ' CTROUT = ?; the route is uppercased and sized to three characters.
            cmd.Parameters.Clear()
            If TextBoxRoute.Text <> Nothing Then
                cmd.Parameters.Add("CTROUT", OleDb.OleDbType.VarChar, 3).Value = TextBoxRoute.Text.ToUpper
            End If
            If con.State <> ConnectionState.Open Then
                con.Open()
            End If
            cmd.Prepare()
            tanks = CType(cmd.ExecuteScalar, Integer)
            cmd.Dispose()
            ' The count sets the bar's maximum; the loop adds one per tank read.
            ProgressBar.Maximum = tanks
            ' A new command replaces the disposed one and carries the same route value for the
            ' select.
            cmd = New OleDb.OleDbCommand(scmd, con)
            If TextBoxRoute.Text <> Nothing Then
                cmd.Parameters.Add("CTROUT", OleDb.OleDbType.VarChar, 3).Value = TextBoxRoute.Text.ToUpper
            End If
            cmd.Prepare()
            dr = cmd.ExecuteReader
            If dr.HasRows Then
                LabelStatus.Text = "Downloading " & tanks & " tanks."

                While dr.Read

                    ' The format is base URL, then address1+address2,+city,+state,+zip, each field
                    ' URL-encoded so that a "#", "&" or "+" in it stays part of the address.
                    gaddr = String.Format("{0}{1}", saddr2, String.Format("{0}+{1},+{2},+{3},+{4}", WebUtility.UrlEncode(dr("CTTAD1").ToString), WebUtility.UrlEncode(dr("CTTAD2").ToString), WebUtility.UrlEncode(dr("CTCITY").ToString), WebUtility.UrlEncode(dr("CTST").ToString), WebUtility.UrlEncode(dr("CTTZP1").ToString)))

                    ' CodeTanks reads gaddr and leaves its result in lat and lng, which the next
                    ' lines copy into the new row.
                    CodeTanks()

                    Dim InstRow As DataRow
                    InstRow = Data.Tables("tanks").NewRow
                    InstRow("acct") = dr("CTCNO")
                    InstRow("seq") = dr("CTSEQ")
                    InstRow("lat") = lat
                    InstRow("long") = lng
                    Data.Tables("tanks").Rows.Add(InstRow)
                    Data.Tables("tanks").AcceptChanges()
                    ProgressBar.Value += 1
                End While

            End If
            con.Close()
            dr.Close()
            cmd.Dispose()
        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Requests gaddr, reads the whole response into memory, decodes it as ASCII and picks the
    ''' coordinates out by splitting text rather than parsing JSON. Any exception, including one
    ''' from a missing piece, is swallowed, so lat and lng stay Nothing; Finally closes the response
    ''' either way.
    ''' </summary>
    Private Sub CodeTanks()
        ' A lookup that fails must leave no coordinates from the tank before, so SaveData skips it.
        data2 = Nothing
        lat = Nothing
        lng = Nothing
        Dim gcord As HttpWebResponse = Nothing
        Try
            Dim gaddrurl As WebRequest = WebRequest.Create(gaddr)
            gcord = gaddrurl.GetResponse

            If gcord.StatusCode = HttpStatusCode.OK Then
                Dim buffer As Byte()
                Dim ms As New MemoryStream()
                Dim stream As Stream = gcord.GetResponseStream
                ' ReDim with upper bound 2048 gives a 2049-byte buffer, refilled until Read
                ' returns 0; each pass copies only the i bytes read.
                ReDim buffer(2048)
                Dim i = stream.Read(buffer, 0, buffer.Length)
                While (i > 0)
                    ms.Write(buffer, 0, i)
                    i = stream.Read(buffer, 0, buffer.Length)
                End While
                stream.Close()
                ms.Close()
                ' ToArray still works on a closed MemoryStream, so the bytes are taken after
                ' Close.
                Dim responseBytes As Byte() = ms.ToArray
                Dim encoding As System.Text.ASCIIEncoding = New System.Text.ASCIIEncoding()
                Dim sReader As String = encoding.GetString(responseBytes)

                If TextBoxRoute.Text <> Nothing Then
                    ' The piece chosen depends on counting "{" splits: piece 13 is tried first
                    ' when there are at least 15 pieces.
                    data1 = sReader.Split(New Char() {"{"c})
                    If data1.Length >= 15 Then
                        data2 = data1.ElementAt(13).Split(New Char() {","c})
                    End If
                    ' test2 is the first comma field of that piece with spaces and quotes removed;
                    ' comparisons start at index 1, skipping its first character.
                    test2 = data2(0).Replace(" ", "")
                    test2 = test2.Replace(Chr(34), "")
                    ' For example, test2 "xnortheast..." has Substring(1,5) = "north", so piece 12
                    ' is chosen; then Substring(1,9) = "northeast" switches to piece 14.
                    If test2.Substring(1, 5) = "north" Or test2.Substring(1, 5) = "bound" Then
                        data2 = data1.ElementAt(12).Split(New Char() {","c})
                    End If
                    If test2.Length >= 10 And data1.Length >= 15 Then
                        If test2.Substring(1, 9) = "northeast" Then
                            data2 = data1.ElementAt(14).Split(New Char() {","c})
                        End If
                    End If

                Else

                End If

                ' For example, "lat" : 41.5 becomes "lat":41.5, then "":41.5, then 41.5 once
                ' colons and quotes are gone.
                latString = data2(0).Replace(" ", "")
                latString = latString.Replace("lat", "")
                latString = latString.Replace(":", "").Replace(Chr(34), "")
                ' A non-numeric value exits early; lat may then be set while lng stays Nothing.
                If IsNumeric(latString) Then
                    lat = CType(latString, Double)
                    ' For example, "lng" : -87.6 } becomes "lng":-87.6}, then -87.6 after removing
                    ' lng, colon, brace and quotes.
                    lngString = data2(1).Replace(" ", "")
                    lngString = lngString.Replace("lng", "")
                    lngString = lngString.Replace(":", "").Replace("}", "").Replace(Chr(34), "")
                    If IsNumeric(lngString) Then
                        lng = CType(lngString, Double)
                    Else
                        Exit Sub
                    End If
                Else
                    Exit Sub
                End If
            End If
        Catch ex As Exception

        Finally
            If gcord IsNot Nothing Then gcord.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Writes coordinates back for each row of the tanks table that has both a latitude and a
    ''' longitude, skipping the rest; code counts the rows written.
    ''' </summary>
    Private Sub SaveData()
        Try
            Dim acct As Long
            Dim lat As Double
            Dim lng As Double
            Dim seq As Long
            Dim code As Integer = 0
            Dim total As Integer = 0
            con.ConnectionString = "Provider=IBMDA400;Data Source=" & My.Settings.System & ";Default Collection=" & My.Settings.Datalib
            ' total counts every row, including ones later skipped, so the status shows written
            ' rows out of all rows read.
            For Each TRow As DataRow In Data.Tables("tanks").Rows
                total = total + 1
            Next
            LabelStatus.Text = "Saving " & total & " tanks."
            For Each tank As DataRow In Data.Tables("tanks").Rows
                acct = CType(tank("acct"), Long)
                seq = CType(tank("seq"), Long)
                If Not IsDBNull(tank("lat")) Then
                    lat = CType(tank("lat"), Double)
                Else
                    Continue For
                End If
                If Not IsDBNull(tank("long")) Then
                    lng = CType(tank("long"), Double)
                Else
                    Continue For
                End If
                code = code + 1
                LabelStatus.Text = "Downloading " & code & " of " & total & " tanks."

                'Begin the process of updating the table this datalib

                cmd.CommandText = "Update U7CSTNK set ctlat = ?, ctlong = ? where ctcno = ? and ctseq = ?"

                ' Parameters follow the order of the ? marks, since OLE DB binds by position; the
                ' row is found by account plus sequence.
                cmd.Parameters.Clear()
                cmd.Parameters.Add("CTLAT", OleDb.OleDbType.Double).Value = lat
                cmd.Parameters.Add("CTLONG", OleDb.OleDbType.Double).Value = lng
                cmd.Parameters.Add("CTCNO", OleDb.OleDbType.Integer).Value = acct
                cmd.Parameters.Add("CTSEQ", OleDb.OleDbType.Integer).Value = seq
                cmd.Connection = con
                ' The connection is opened for each update and closed after it.
                If con.State <> ConnectionState.Open Then
                    con.Open()
                End If
                cmd.Prepare()
                cmd.ExecuteNonQuery()
                con.Close()
                cmd.Dispose()

            Next
            ' This is reached only when every update finished without an exception. With no tank
            ' coded there is no success to show.
            success = code > 0
        Catch ex As Exception
            ' An exception stops the remaining updates; those already executed stay written.
            success = False
            MsgBox(ex.ToString)
        Finally
            ' Runs in every case, resetting the status and the bar for the next click.
            LabelStatus.Text = "Done"
            ProgressBar.Value = 0
            con.Close()
        End Try
    End Sub
End Class
