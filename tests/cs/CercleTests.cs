/*
 * Checks the circle test form and CMath: one click fills a text box and opens no message box, an
 * out-of-range coordinate throws, and Carre squares numeric text.
 */
using System;
using System.Windows.Forms;
using Cercle;
using MireRen;
using Xunit;

public class CercleTests
{
    [Fact]
    public void TestButtonFillsTheTextBox()
    {
        using (Form form = new TestPointCercle.Form1())
        {
            form.Show();
            Assert.Empty(Ui.Click(form, "Button1"));
            // Splitting on "\r\n" with StringSplitOptions.None keeps the empty fourth line, so the
            // blank line in the text box is checked too.
            Assert.Equal(new[] { "Création OK : 1 , 2 , 3", "Affectation OK : 8 , 2 , 63", "GetInfo : CCercle.GetInfo", "", "Affectation OK : 8 , 2 , 63" },
                form.Controls["TextBox1"].Text.Split(new[] { "\r\n" }, StringSplitOptions.None));
        }
    }

    [Fact]
    public void CoordinateOutsideTheIntRangeOverflows()
    {
        // The argument is a long, 2147483648, one past int.MaxValue; the test expects the
        // constructor to throw rather than wrap it.
        Assert.Throws<OverflowException>(() => new CCercle(1L + int.MaxValue, 0, 1));
    }

    [Fact]
    public void CarreSquaresANumberAndRefusesText()
    {
        Assert.Equal("9", new CMath().Carre("-3"));
        Assert.Throws<FormatException>(() => new CMath().Carre("douze"));
    }
}
