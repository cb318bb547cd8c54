// Stand-in for the QRCodeHandler library: QRCode.GenerateCodeWithoutLogo, the QR code image of a text (the account
// manager's mobile-services address), drawn by the QRCoder package.
using System.Drawing;

namespace QRCodeHandler
{
    public class QRCode
    {
        /// <summary>The QR code of the text as a black-on-white bitmap (error correction level Q, 10 pixels a module).</summary>
        public Bitmap GenerateCodeWithoutLogo(string text)
        {
            using (var generator = new QRCoder.QRCodeGenerator())
            using (var data = generator.CreateQrCode(text ?? "", QRCoder.QRCodeGenerator.ECCLevel.Q))
            using (var code = new QRCoder.QRCode(data))
            {
                return code.GetGraphic(10);
            }
        }
    }
}
