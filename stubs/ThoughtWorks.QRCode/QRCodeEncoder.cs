// Stand-in for the ThoughtWorks.QRCode library, which is not served here. QRCodeEncoder keeps the
// members that TalmeRen's _Function module uses and hands the encoding on to the QRCoder package,
// honouring the version, error-correction level, scale, colours and encode mode that were set.
using System;
using System.Drawing;
using QRCoder;

namespace ThoughtWorks.QRCode.Codec
{
	public class QRCodeEncoder
	{
		public enum ENCODE_MODE { ALPHA_NUMERIC, NUMERIC, BYTE }
		public enum ERROR_CORRECTION { L, M, Q, H }

		const string AlphaNumericSet = "0123456789ABCDEFGHIJKLMNOPQRSTUVWXYZ $%*+-./:";

		public Color QRCodeForegroundColor { get; set; } = Color.Black;
		public Color QRCodeBackgroundColor { get; set; } = Color.White;
		public int QRCodeScale { get; set; } = 4;
		public int QRCodeVersion { get; set; } = 7;
		public ENCODE_MODE QRCodeEncodeMode { get; set; } = ENCODE_MODE.BYTE;
		public ERROR_CORRECTION QRCodeErrorCorrect { get; set; } = ERROR_CORRECTION.M;

		/// <summary>One pixel square of QRCodeScale a module, no quiet zone.</summary>
		public Bitmap Encode(string content)
		{
			string allowed = QRCodeEncodeMode == ENCODE_MODE.NUMERIC ? "0123456789" : AlphaNumericSet;
			if (QRCodeEncodeMode != ENCODE_MODE.BYTE)
				foreach (char c in content)
					if (allowed.IndexOf(c) < 0)
						throw new ArgumentException("'" + c + "' can't be encoded in " + QRCodeEncodeMode + " mode.");
			var level = (QRCodeGenerator.ECCLevel)Enum.Parse(typeof(QRCodeGenerator.ECCLevel), QRCodeErrorCorrect.ToString());
			using (var generator = new QRCodeGenerator())
			using (var data = generator.CreateQrCode(content, level, QRCodeEncodeMode == ENCODE_MODE.BYTE, false, QRCodeGenerator.EciMode.Default, QRCodeVersion))
			using (var code = new QRCoder.QRCode(data))
				return code.GetGraphic(QRCodeScale, QRCodeForegroundColor, QRCodeBackgroundColor, false);
		}
	}
}
