' Simulates a five-disk striped array with rotating XOR parity, using twenty-five text boxes on a
' form. Boxes whose numbers leave the same remainder when divided by 5 form one stripe. In each
' stripe one box holds the XOR of the other four: TextBox25, 19, 13, 7 and 1, so the parity slot
' falls on a different member in each stripe. Paritate_Load fills the data boxes and computes
' every parity box. After that, each data box's Validated handler either recomputes its stripe's
' parity after a numeric entry or rebuilds the box from the other four after a non-numeric one,
' and Scriere or Refacere shows the matching picture and caption.
Option Strict On
Imports VB = Microsoft.VisualBasic
Imports System.IO
Namespace RAID
Public Class Paritate

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
    End Sub

    ''' <summary>
    ''' Fills the twenty data boxes and then derives all five parity boxes from them. The data must
    ''' be set first because each parity line reads its four data boxes through CLng.
    ''' </summary>
    Private Sub Paritate_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        TextBox2.Text = CStr(2)
        TextBox3.Text = CStr(3)
        TextBox4.Text = CStr(4)
        TextBox5.Text = CStr(5)
        TextBox6.Text = CStr(6)
        TextBox8.Text = CStr(8)
        TextBox9.Text = CStr(9)
        TextBox10.Text = CStr(10)
        ' TextBox11 gets 1, not 11, so the parity of its stripe below is computed from 6, 1, 16
        ' and 21.
        TextBox11.Text = CStr(1)
        TextBox12.Text = CStr(12)
        TextBox14.Text = CStr(14)
        TextBox15.Text = CStr(15)
        TextBox16.Text = CStr(16)
        TextBox17.Text = CStr(17)
        TextBox18.Text = CStr(18)
        TextBox20.Text = CStr(20)
        TextBox21.Text = CStr(21)
        TextBox22.Text = CStr(22)
        TextBox23.Text = CStr(23)
        TextBox24.Text = CStr(24)
        ' 5 Xor 10 = 15, 15 Xor 15 = 0 and 0 Xor 20 = 20, so TextBox25 starts at 20. XOR is its
        ' own inverse, so any one of a stripe's five boxes equals the XOR of the other four, and
        ' the handlers rely on this to rebuild a box.
        TextBox25.Text = CStr(CLng(TextBox5.Text) Xor CLng(TextBox10.Text) Xor CLng(TextBox15.Text) Xor CLng(TextBox20.Text))
        ' 4 Xor 9 Xor 14 Xor 24 gives 27.
        TextBox19.Text = CStr(CLng(TextBox4.Text) Xor CLng(TextBox9.Text) Xor CLng(TextBox14.Text) Xor CLng(TextBox24.Text))
        ' 3 Xor 8 Xor 18 Xor 23 gives 14.
        TextBox13.Text = CStr(CLng(TextBox3.Text) Xor CLng(TextBox8.Text) Xor CLng(TextBox18.Text) Xor CLng(TextBox23.Text))
        ' 2 Xor 12 Xor 17 Xor 22 gives 9.
        TextBox7.Text = CStr(CLng(TextBox2.Text) Xor CLng(TextBox12.Text) Xor CLng(TextBox17.Text) Xor CLng(TextBox22.Text))
        ' 6 Xor 1 Xor 16 Xor 21 gives 2.
        TextBox1.Text = CStr(CLng(TextBox6.Text) Xor CLng(TextBox11.Text) Xor CLng(TextBox16.Text) Xor CLng(TextBox21.Text))
        ' Opens the form showing the write illustration and caption.
        Call Scriere()
        Label7.Text = "Daca se schimba o valoare intr-o casuta se observa reactualizarea paritatii pe fasia respectiva, iar daca se va introduce o valoare nenumerica, se recons" & _
        "truieste continutul casutei cu ajutorul valorilor discurilor ramase si a paritatii de pe fasia respectiva. Trecerea de la o casuta la alta se face cu tasta Tab."
    End Sub

    ''' <summary>
    ''' Switches the picture to paritate.bmp, resolved against the process's current directory, and
    ''' sets the write caption in Label1.
    ''' </summary>
    Private Sub Scriere()
        ' The previous image is held and disposed only after the new one has loaded. A missing
        ' file therefore leaves the old picture on screen rather than a disposed one.
        Dim old As Image = PictureBox1.Image
        ' Only a missing file is handled here; any other exception from Image.FromFile reaches the
        ' caller.
        Try
            PictureBox1.Image = Image.FromFile("paritate.bmp")
        Catch ex As FileNotFoundException
            MsgBox("Lipseste fisirul imagine paritate.bmp")
            ' Leaving early also leaves Label1 untouched, so the caption still matches the picture
            ' that remains.
            Exit Sub
        End Try
        If old IsNot Nothing Then old.Dispose()
        Label1.Text = "Scrierea unei date pe o fasie de disc si actualizarea paritatii"

    End Sub
    ''' <summary>
    ''' Same pattern as Scriere but with the reconstruction picture and caption. The handlers call
    ''' it only on the path where a box was rebuilt.
    ''' </summary>
    Private Sub Refacere()
        Dim old As Image = PictureBox1.Image
        Try
            PictureBox1.Image = Image.FromFile("reconstructie.bmp")
        Catch ex As FileNotFoundException
            MsgBox("Lipseste fisirul imagine reconstructie.bmp")
            Exit Sub
        End Try
        If old IsNot Nothing Then old.Dispose()
        Label1.Text = "Reconstructia datelor pe o fasie de disc"
    End Sub

    ''' <summary>
    ''' Handles the stripe 5, 10, 15, 20 with parity in TextBox25. Validated runs after focus leaves
    ''' the box, for example on Tab. Text that CLng cannot convert takes the Catch path and is
    ''' replaced; otherwise the stripe's parity is recomputed with the new value.
    ''' </summary>
    Private Sub TextBox5_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox5.Validated

        Try
            ' val1 is never read; the conversion runs only to see whether it throws.
            Dim val1 As Long = CLng(TextBox5.Text)
        Catch ex As Exception
            ' With the starting values, 20 Xor 10 Xor 15 Xor 20 = 5, which restores the original
            ' content. The parity is left as it was, because the rebuilt value already agrees with
            ' it.
            TextBox5.Text = CStr(CLng(TextBox25.Text) Xor CLng(TextBox10.Text) Xor CLng(TextBox15.Text) Xor CLng(TextBox20.Text))
            Call Refacere()
            ' Returning here skips the write picture and the parity update below.
            Exit Sub
        End Try

        ' If 7 is entered here, TextBox25 becomes 7 Xor 10 Xor 15 Xor 20 = 22.
        Call Scriere()
        TextBox25.Text = CStr(CLng(TextBox5.Text) Xor CLng(TextBox10.Text) Xor CLng(TextBox15.Text) Xor CLng(TextBox20.Text))

    End Sub

    ''' <summary>
    ''' Same stripe as TextBox5; the rebuild reads TextBox25 in place of this box.
    ''' </summary>
    Private Sub TextBox10_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox10.Validated
        Try
            Dim val1 As Long = CLng(TextBox10.Text)
        Catch ex As Exception
            ' Starting values give 5 Xor 20 Xor 15 Xor 20 = 10.
            TextBox10.Text = CStr(CLng(TextBox5.Text) Xor CLng(TextBox25.Text) Xor CLng(TextBox15.Text) Xor CLng(TextBox20.Text))
            Call Refacere()
            Exit Sub
        End Try

        Call Scriere()
        TextBox25.Text = CStr(CLng(TextBox5.Text) Xor CLng(TextBox10.Text) Xor CLng(TextBox15.Text) Xor CLng(TextBox20.Text))
    End Sub

    ''' <summary>
    ''' Same stripe and parity box; a rebuild XORs TextBox5, 10, 25 and 20.
    ''' </summary>
    Private Sub TextBox15_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox15.Validated
        Try
            Dim val1 As Long = CLng(TextBox15.Text)
        Catch ex As Exception
            TextBox15.Text = CStr(CLng(TextBox5.Text) Xor CLng(TextBox10.Text) Xor CLng(TextBox25.Text) Xor CLng(TextBox20.Text))
            Call Refacere()
            Exit Sub
        End Try

        Call Scriere()
        TextBox25.Text = CStr(CLng(TextBox5.Text) Xor CLng(TextBox10.Text) Xor CLng(TextBox15.Text) Xor CLng(TextBox20.Text))

    End Sub

    ''' <summary>
    ''' Last data box of the TextBox25 stripe, following the same parse, rebuild or update pattern.
    ''' </summary>
    Private Sub TextBox20_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox20.Validated
        Try
            Dim val1 As Long = CLng(TextBox20.Text)
        Catch ex As Exception
            TextBox20.Text = CStr(CLng(TextBox5.Text) Xor CLng(TextBox10.Text) Xor CLng(TextBox15.Text) Xor CLng(TextBox25.Text))
            Call Refacere()
            Exit Sub
        End Try

        Call Scriere()
        TextBox25.Text = CStr(CLng(TextBox5.Text) Xor CLng(TextBox10.Text) Xor CLng(TextBox15.Text) Xor CLng(TextBox20.Text))

    End Sub

    ''' <summary>
    ''' Handles the stripe 4, 9, 14, 24 with parity in TextBox19.
    ''' </summary>
    Private Sub TextBox4_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox4.Validated
        Try
            Dim val1 As Long = CLng(TextBox4.Text)
        Catch ex As Exception
            ' Starting values: 27 Xor 9 Xor 14 Xor 24 = 4.
            TextBox4.Text = CStr(CLng(TextBox19.Text) Xor CLng(TextBox9.Text) Xor CLng(TextBox14.Text) Xor CLng(TextBox24.Text))
            Call Refacere()
            Exit Sub
        End Try

        Call Scriere()
        ' CLng rounds a decimal entry such as 4.6 to 5 while the box keeps showing the typed text,
        ' so the parity is computed from the rounded number.
        TextBox19.Text = CStr(CLng(TextBox4.Text) Xor CLng(TextBox9.Text) Xor CLng(TextBox14.Text) Xor CLng(TextBox24.Text))

    End Sub

    ''' <summary>
    ''' Same stripe as TextBox4; the rebuild reads TextBox19 in place of this box.
    ''' </summary>
    Private Sub TextBox9_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox9.Validated
        Try
            Dim val1 As Long = CLng(TextBox9.Text)
        Catch ex As Exception
            TextBox9.Text = CStr(CLng(TextBox4.Text) Xor CLng(TextBox19.Text) Xor CLng(TextBox14.Text) Xor CLng(TextBox24.Text))
            Call Refacere()
            Exit Sub
        End Try

        Call Scriere()
        TextBox19.Text = CStr(CLng(TextBox4.Text) Xor CLng(TextBox9.Text) Xor CLng(TextBox14.Text) Xor CLng(TextBox24.Text))

    End Sub

    ''' <summary>
    ''' Same stripe; a rebuild XORs TextBox4, 9, 19 and 24.
    ''' </summary>
    Private Sub TextBox14_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox14.Validated
        Try
            Dim val1 As Long = CLng(TextBox14.Text)
        Catch ex As Exception
            TextBox14.Text = CStr(CLng(TextBox4.Text) Xor CLng(TextBox9.Text) Xor CLng(TextBox19.Text) Xor CLng(TextBox24.Text))
            Call Refacere()
            Exit Sub
        End Try

        Call Scriere()
        TextBox19.Text = CStr(CLng(TextBox4.Text) Xor CLng(TextBox9.Text) Xor CLng(TextBox14.Text) Xor CLng(TextBox24.Text))

    End Sub

    ''' <summary>
    ''' Last data box of the TextBox19 stripe.
    ''' </summary>
    Private Sub TextBox24_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox24.Validated
        Try
            Dim val1 As Long = CLng(TextBox24.Text)
        Catch ex As Exception
            TextBox24.Text = CStr(CLng(TextBox4.Text) Xor CLng(TextBox9.Text) Xor CLng(TextBox14.Text) Xor CLng(TextBox19.Text))
            Call Refacere()
            Exit Sub
        End Try

        Call Scriere()
        TextBox19.Text = CStr(CLng(TextBox4.Text) Xor CLng(TextBox9.Text) Xor CLng(TextBox14.Text) Xor CLng(TextBox24.Text))

    End Sub

    ''' <summary>
    ''' Handles the stripe 3, 8, 18, 23 with parity in TextBox13.
    ''' </summary>
    Private Sub TextBox3_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox3.Validated
        Try
            Dim val1 As Long = CLng(TextBox3.Text)
        Catch ex As Exception
            ' Starting values: 14 Xor 8 Xor 18 Xor 23 = 3.
            TextBox3.Text = CStr(CLng(TextBox13.Text) Xor CLng(TextBox8.Text) Xor CLng(TextBox18.Text) Xor CLng(TextBox23.Text))
            Call Refacere()
            Exit Sub
        End Try

        Call Scriere()
        TextBox13.Text = CStr(CLng(TextBox3.Text) Xor CLng(TextBox8.Text) Xor CLng(TextBox18.Text) Xor CLng(TextBox23.Text))

    End Sub

    ''' <summary>
    ''' Same stripe as TextBox3; the rebuild reads TextBox13 in place of this box.
    ''' </summary>
    Private Sub TextBox8_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox8.Validated
        Try
            Dim val1 As Long = CLng(TextBox8.Text)
        Catch ex As Exception
            TextBox8.Text = CStr(CLng(TextBox3.Text) Xor CLng(TextBox13.Text) Xor CLng(TextBox18.Text) Xor CLng(TextBox23.Text))
            Call Refacere()
            Exit Sub
        End Try

        Call Scriere()
        TextBox13.Text = CStr(CLng(TextBox3.Text) Xor CLng(TextBox8.Text) Xor CLng(TextBox18.Text) Xor CLng(TextBox23.Text))
    End Sub

    ''' <summary>
    ''' Same stripe; a rebuild XORs TextBox3, 8, 13 and 23.
    ''' </summary>
    Private Sub TextBox18_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox18.Validated
        Try
            Dim val1 As Long = CLng(TextBox18.Text)
        Catch ex As Exception
            TextBox18.Text = CStr(CLng(TextBox3.Text) Xor CLng(TextBox8.Text) Xor CLng(TextBox13.Text) Xor CLng(TextBox23.Text))
            Call Refacere()
            Exit Sub
        End Try

        Call Scriere()
        TextBox13.Text = CStr(CLng(TextBox3.Text) Xor CLng(TextBox8.Text) Xor CLng(TextBox18.Text) Xor CLng(TextBox23.Text))

    End Sub

    ''' <summary>
    ''' Last data box of the TextBox13 stripe.
    ''' </summary>
    Private Sub TextBox23_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox23.Validated
        Try
            Dim val1 As Long = CLng(TextBox23.Text)
        Catch ex As Exception
            TextBox23.Text = CStr(CLng(TextBox3.Text) Xor CLng(TextBox8.Text) Xor CLng(TextBox18.Text) Xor CLng(TextBox13.Text))
            Call Refacere()
            Exit Sub
        End Try

        Call Scriere()
        TextBox13.Text = CStr(CLng(TextBox3.Text) Xor CLng(TextBox8.Text) Xor CLng(TextBox18.Text) Xor CLng(TextBox23.Text))
    End Sub

    ''' <summary>
    ''' Handles the stripe 2, 12, 17, 22 with parity in TextBox7.
    ''' </summary>
    Private Sub TextBox2_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox2.Validated
        Try
            Dim val1 As Long = CLng(TextBox2.Text)
        Catch ex As Exception
            ' Starting values: 9 Xor 12 Xor 17 Xor 22 = 2.
            TextBox2.Text = CStr(CLng(TextBox7.Text) Xor CLng(TextBox12.Text) Xor CLng(TextBox17.Text) Xor CLng(TextBox22.Text))
            Call Refacere()
            Exit Sub
        End Try

        Call Scriere()
        TextBox7.Text = CStr(CLng(TextBox2.Text) Xor CLng(TextBox12.Text) Xor CLng(TextBox17.Text) Xor CLng(TextBox22.Text))
    End Sub

    ''' <summary>
    ''' Same stripe as TextBox2; the rebuild reads TextBox7 in place of this box.
    ''' </summary>
    Private Sub TextBox12_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox12.Validated
        Try
            Dim val1 As Long = CLng(TextBox12.Text)
        Catch ex As Exception
            TextBox12.Text = CStr(CLng(TextBox2.Text) Xor CLng(TextBox7.Text) Xor CLng(TextBox17.Text) Xor CLng(TextBox22.Text))
            Call Refacere()
            Exit Sub
        End Try

        Call Scriere()
        TextBox7.Text = CStr(CLng(TextBox2.Text) Xor CLng(TextBox12.Text) Xor CLng(TextBox17.Text) Xor CLng(TextBox22.Text))
    End Sub

    ''' <summary>
    ''' Same stripe; a rebuild XORs TextBox2, 12, 7 and 22.
    ''' </summary>
    Private Sub TextBox17_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox17.Validated
        Try
            Dim val1 As Long = CLng(TextBox17.Text)
        Catch ex As Exception
            TextBox17.Text = CStr(CLng(TextBox2.Text) Xor CLng(TextBox12.Text) Xor CLng(TextBox7.Text) Xor CLng(TextBox22.Text))
            Call Refacere()
            Exit Sub
        End Try

        Call Scriere()
        TextBox7.Text = CStr(CLng(TextBox2.Text) Xor CLng(TextBox12.Text) Xor CLng(TextBox17.Text) Xor CLng(TextBox22.Text))
    End Sub

    ''' <summary>
    ''' Last data box of the TextBox7 stripe.
    ''' </summary>
    Private Sub TextBox22_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox22.Validated
        Try
            Dim val1 As Long = CLng(TextBox22.Text)
        Catch ex As Exception
            TextBox22.Text = CStr(CLng(TextBox2.Text) Xor CLng(TextBox12.Text) Xor CLng(TextBox17.Text) Xor CLng(TextBox7.Text))
            Call Refacere()
            Exit Sub
        End Try

        Call Scriere()
        TextBox7.Text = CStr(CLng(TextBox2.Text) Xor CLng(TextBox12.Text) Xor CLng(TextBox17.Text) Xor CLng(TextBox22.Text))
    End Sub

    ''' <summary>
    ''' Handles the stripe 6, 11, 16, 21 with parity in TextBox1.
    ''' </summary>
    Private Sub TextBox6_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox6.Validated
        Try
            Dim val1 As Long = CLng(TextBox6.Text)
        Catch ex As Exception
            ' Starting values: 2 Xor 1 Xor 16 Xor 21 = 6.
            TextBox6.Text = CStr(CLng(TextBox1.Text) Xor CLng(TextBox11.Text) Xor CLng(TextBox16.Text) Xor CLng(TextBox21.Text))
            Call Refacere()
            Exit Sub
        End Try

        Call Scriere()
        TextBox1.Text = CStr(CLng(TextBox6.Text) Xor CLng(TextBox11.Text) Xor CLng(TextBox16.Text) Xor CLng(TextBox21.Text))
    End Sub

    ''' <summary>
    ''' Same stripe as TextBox6; the rebuild reads TextBox1 in place of this box.
    ''' </summary>
    Private Sub TextBox11_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox11.Validated
        Try
            Dim val1 As Long = CLng(TextBox11.Text)
        Catch ex As Exception
            ' Starting values: 6 Xor 2 Xor 16 Xor 21 = 1, the value this box was given at load.
            TextBox11.Text = CStr(CLng(TextBox6.Text) Xor CLng(TextBox1.Text) Xor CLng(TextBox16.Text) Xor CLng(TextBox21.Text))
            Call Refacere()
            Exit Sub
        End Try

        Call Scriere()
        TextBox1.Text = CStr(CLng(TextBox6.Text) Xor CLng(TextBox11.Text) Xor CLng(TextBox16.Text) Xor CLng(TextBox21.Text))
    End Sub

    ''' <summary>
    ''' Same stripe; a rebuild XORs TextBox6, 11, 1 and 21.
    ''' </summary>
    Private Sub TextBox16_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox16.Validated
        Try
            Dim val1 As Long = CLng(TextBox16.Text)
        Catch ex As Exception
            TextBox16.Text = CStr(CLng(TextBox6.Text) Xor CLng(TextBox11.Text) Xor CLng(TextBox1.Text) Xor CLng(TextBox21.Text))
            Call Refacere()
            Exit Sub
        End Try

        Call Scriere()
        TextBox1.Text = CStr(CLng(TextBox6.Text) Xor CLng(TextBox11.Text) Xor CLng(TextBox16.Text) Xor CLng(TextBox21.Text))
    End Sub

    ''' <summary>
    ''' Last data box of the TextBox1 stripe.
    ''' </summary>
    Private Sub TextBox21_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox21.Validated
        Try
            Dim val1 As Long = CLng(TextBox21.Text)
        Catch ex As Exception
            ' Starting values: 6 Xor 1 Xor 16 Xor 2 = 21.
            TextBox21.Text = CStr(CLng(TextBox6.Text) Xor CLng(TextBox11.Text) Xor CLng(TextBox16.Text) Xor CLng(TextBox1.Text))
            Call Refacere()
            Exit Sub
        End Try

        Call Scriere()
        TextBox1.Text = CStr(CLng(TextBox6.Text) Xor CLng(TextBox11.Text) Xor CLng(TextBox16.Text) Xor CLng(TextBox21.Text))
    End Sub
End Class
End Namespace
