using System;
using System.Drawing;
using System.Drawing.Imaging;
using System.IO;

namespace QuareTix.Common
{
    /// <summary>Stores images as Base64 text inside XML files.</summary>
    public class XmlHelper
    {
        public string ImageToBase64(Image image, ImageFormat format)
        {
            using (var stream = new MemoryStream())
            {
                image.Save(stream, format);
                return Convert.ToBase64String(stream.ToArray());
            }
        }

        /// <summary>The image held by the Base64 text; null for an empty text.</summary>
        public Image Base64ToImage(string base64)
        {
            if (string.IsNullOrEmpty(base64))
            {
                return null;
            }
            byte[] bytes = Convert.FromBase64String(base64);
            // The image keeps reading from its stream, so the stream is not disposed here.
            var stream = new MemoryStream(bytes, 0, bytes.Length);
            return Image.FromStream(stream, true);
        }
    }
}
