// Stand-in for the outside barcode SDK (namespace SoftekBarcodeNet), which can't be had here: only
// the members the barcode tool uses. The decoding is handed on to ZXing.Net. The Read* switches
// choose the symbologies; non-interleaved 2 of 5, micro PDF417, patch codes and the numeric switch
// have no ZXing reader and find nothing. MultipleRead finds every code in the image, a scan
// direction with a vertical part also tries the image turned, and AllowDuplicateValues off drops
// repeated texts. The other settings are kept only, for the tool to read back.
using System;
using System.Collections.Generic;
using System.Drawing;
using System.IO;
using System.Linq;
using System.Text.RegularExpressions;
using ZXing;

namespace SoftekBarcodeNet
{
    public class BarcodeReader
    {
        List<string> found = new List<string>();

        public string LicenseKey { get; set; }
        public int DeskewMode { get; set; }
        public int NoiseReduction { get; set; }
        public int LineJump { get; set; }
        public int SkewTolerance { get; set; }
        public int SkewLineJump { get; set; }
        public int QuietZoneSize { get; set; }
        public int ColorProcessingLevel { get; set; }
        public int MinSpaceBarWidth { get; set; }
        public int GammaCorrection { get; set; }
        public int ScanDirection { get; set; }
        public int DatabarOptions { get; set; }
        public int PageNo { get; set; }
        public bool MedianFilter { get; set; }
        public bool UseOverSampling { get; set; }
        public bool AllowDuplicateValues { get; set; }
        public bool ShowCheckDigit { get; set; }
        public bool ConvertUPCEToEAN13 { get; set; }
        public bool MultipleRead { get; set; }

        public bool ReadCodabar { get; set; }
        public bool ReadCode128 { get; set; }
        public bool ReadShortCode128 { get; set; }
        public bool ReadCode25 { get; set; }
        public bool ReadCode25ni { get; set; }
        public bool ReadCode39 { get; set; }
        public bool ReadCode93 { get; set; }
        public bool ReadDatabar { get; set; }
        public bool ReadDataMatrix { get; set; }
        public bool ReadEAN13 { get; set; }
        public bool ReadEAN8 { get; set; }
        public bool ReadMicroPDF417 { get; set; }
        public bool ReadNumeric { get; set; }
        public bool ReadPatchCodes { get; set; }
        public bool ReadPDF417 { get; set; }
        public bool ReadUPCA { get; set; }
        public bool ReadUPCE { get; set; }

        // Sets the switches named by the elements, e.g. "<ReadCode93>1</ReadCode93>", given as text
        // or as the name of a file holding it. Names this reader has no setting for are passed over.
        public void LoadXMLSettings(string settings)
        {
            string xml = settings.TrimStart().StartsWith("<") ? settings : File.ReadAllText(settings);
            foreach (Match m in Regex.Matches(xml, @"<(\w+)>\s*([^<]*?)\s*<"))
            {
                var p = GetType().GetProperty(m.Groups[1].Value,
                    System.Reflection.BindingFlags.Public | System.Reflection.BindingFlags.Instance | System.Reflection.BindingFlags.IgnoreCase);
                string v = m.Groups[2].Value;
                if (p?.PropertyType == typeof(bool)) p.SetValue(this, v == "1" || v.Equals("true", StringComparison.OrdinalIgnoreCase));
                else if (p?.PropertyType == typeof(int)) p.SetValue(this, int.Parse(v));
            }
        }

        // Returns the number of codes found, or -1 when the image can't be read.
        public int ScanBarCodeFromBitmap(Bitmap bitmap)
        {
            var formats = new List<BarcodeFormat>();
            void Use(bool on, params BarcodeFormat[] f) { if (on) formats.AddRange(f); }
            Use(ReadCodabar, BarcodeFormat.CODABAR);
            Use(ReadCode128 || ReadShortCode128, BarcodeFormat.CODE_128);
            Use(ReadCode25, BarcodeFormat.ITF);
            Use(ReadCode39, BarcodeFormat.CODE_39);
            Use(ReadCode93, BarcodeFormat.CODE_93);
            Use(ReadDatabar, BarcodeFormat.RSS_14, BarcodeFormat.RSS_EXPANDED);
            Use(ReadDataMatrix, BarcodeFormat.DATA_MATRIX);
            Use(ReadEAN13, BarcodeFormat.EAN_13);
            Use(ReadEAN8, BarcodeFormat.EAN_8);
            Use(ReadPDF417, BarcodeFormat.PDF_417);
            Use(ReadUPCA, BarcodeFormat.UPC_A);
            Use(ReadUPCE, BarcodeFormat.UPC_E);
            found = new List<string>();
            if (formats.Count == 0) return 0;
            try
            {
                var reader = new ZXing.BarcodeReader { AutoRotate = (ScanDirection & 10) != 0 };
                reader.Options.PossibleFormats = formats;
                reader.Options.TryHarder = true;
                var results = MultipleRead ? reader.DecodeMultiple(bitmap) : new[] { reader.Decode(bitmap) };
                var texts = (results ?? new Result[0]).Where(r => r != null).Select(r => r.Text);
                found = (AllowDuplicateValues ? texts : texts.Distinct()).ToList();
                return found.Count;
            }
            catch (Exception)
            {
                return -1;
            }
        }

        // The text of the index-th code found, counted from 1; "" past the last.
        public string GetBarString(int index) => index >= 1 && index <= found.Count ? found[index - 1] : "";
    }
}
