' Fills a checked list box with charger serial numbers returned by the MySQL stored procedure
' GetChargers, filtered by this machine's domain-and-host identifier, and returns the user's
' selection as one comma-joined string. Initialize must run before the form is used, or the list
' stays empty. GetCheckedSN reads whatever is checked at the time it is called. Button1 only
' closes the form.
Imports MySql
Imports MySql.Data
Imports MySql.Data.MySqlClient

Public Class frmDeltaQDBDownload
    Public Sub Initialize()

        Dim cn As MySqlConnection = Nothing
        Dim da As MySqlDataAdapter

        Try

            ' For example, user domain "LAB" and host "PC7" give "LAB_PC7".
            Dim hostname As String = GetHostname()
            cn = New MySqlConnection(DeltaQDBApp.MySQLConnectionString)

            Dim cmd As MySqlCommand = _
                New MySqlCommand("Call GetChargers(@hostname)", cn)
            cmd.Parameters.AddWithValue("@hostname", hostname)

            Dim ds As DataSet = New DataSet
            Dim NumOfCols As Integer
            Dim sn As String
            Dim NumOfRows As Integer
            Dim dr As DataRow

            da = New MySqlDataAdapter
            cn.Open()
            da.SelectCommand = cmd
            ' The filled table is named "chargeeventtable", and the lookups below must use that
            ' same name.
            da.Fill(ds, "chargeeventtable")

            NumOfRows = ds.Tables("chargeeventtable").Rows.Count

            Dim Row(NumOfRows) As String

            For i As Integer = 0 To NumOfRows - 1 Step 1
                dr = ds.Tables("chargeeventtable").Rows(i)
                NumOfCols = dr.ItemArray.Length
                ' Only the first column of each row is treated as the serial number; any other
                ' columns are ignored.
                sn = dr.ItemArray(0)
                Row(i) = sn

                CheckedListBox1.Items.Add(sn)

            Next

        Catch myerror As MySqlException
            ' Only MySqlException is caught and shown; the Finally block still closes the
            ' connection if any other error occurs.
            MsgBox(myerror.Message, MsgBoxStyle.Exclamation)
        Finally
            If cn IsNot Nothing Then cn.Close()
        End Try

    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click

        Me.Close()

    End Sub

    ''' <summary>
    ''' Each checked item is followed by a comma, so checking "A" and "B" gives "A,B," and checking
    ''' nothing gives "".
    ''' </summary>
    Public Function GetCheckedSN() As String
        Dim nCheckedIndex As Integer
        Dim kk As Integer
        Dim sns As String = ""

        For kk = 0 To CheckedListBox1.CheckedIndices.Count - 1
            nCheckedIndex = CheckedListBox1.CheckedIndices(kk)
            sns = sns & CStr(CheckedListBox1.Items(nCheckedIndex)) & ","
        Next

        Return sns

    End Function
    Private Function GetHostname() As String

        Dim hostname As String = Net.Dns.GetHostName
        Return Environment.UserDomainName() & "_" & hostname

    End Function

End Class
