using System.Drawing;
using Obtaza.PrideLia.Resources;
using Xunit;

namespace Obtaza.Tests.Resources
{
    public class IconsTests
    {
        [Fact]
        public void MakeGrayscale3_WeighsRedGreenBlueIntoGrey()
        {
            var original = new Bitmap(2, 1);
            original.SetPixel(0, 0, Color.FromArgb(255, 0, 0));
            original.SetPixel(1, 0, Color.FromArgb(0, 0, 255));

            Bitmap grey = Icons.MakeGrayscale3(original);

            Color red = grey.GetPixel(0, 0), blue = grey.GetPixel(1, 0);
            Assert.InRange(red.R, 74, 80);
            Assert.Equal(red.R, red.G);
            Assert.Equal(red.G, red.B);
            Assert.InRange(blue.B, 26, 31);
            Assert.Null(Icons.MakeGrayscale3(null));
        }
    }
}
