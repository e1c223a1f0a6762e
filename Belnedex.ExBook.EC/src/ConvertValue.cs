/*
 * Static helpers that turn loosely formatted strings into numbers, booleans, dates and colors,
 * convert between byte arrays and hexadecimal text, join and split delimited values, pack a color
 * into an integer HSL code, and round decimals or doubles in a fixed direction. The string parsers
 * share one pattern: null, blank or unparsable input yields the type's default instead of an
 * exception. ToColor, VB6ToColor, Format and ToIntArray go through ToInt or ToDecimal, so they
 * handle bad text the same way.
 */
using System;
using System.Text;

namespace Belnedex.ExBook.EC
{
    static class ConvertValue
    {
        /// <summary>
        /// stringをbyteに変換する
        /// </summary>
        public static byte ToByte(string s)
        {
            byte val = 0;
            // Null and whitespace-only strings skip parsing and return 0; TryParse also leaves 0
            // on failure, so "abc" or an out-of-range "300" both give 0.
            if (s != null && s.Trim().Length > 0)
            {
                Byte.TryParse(s, out val);
            }
            return val;
        }

        /// <summary>
        /// stringをshortに変換する
        /// </summary>
        public static short ToShort(string s)
        {
            short val = 0;
            if (s != null && s.Trim().Length > 0)
            {
                Int16.TryParse(s, out val);
            }
            return val;
        }

        /// <summary>
        /// stringをintに変換する
        /// </summary>
        public static int ToInt(string s)
        {
            int val = 0;
            if (s != null && s.Trim().Length > 0)
            {
                // Only integer text is accepted, so "12.5" returns 0 rather than 12.
                Int32.TryParse(s, out val);
            }
            return val;
        }

        /// <summary>
        /// stringをuintに変換する
        /// </summary>
        public static uint ToUInt(string s)
        {
            uint val = 0;
            if (s != null && s.Trim().Length > 0)
            {
                UInt32.TryParse(s, out val);
            }
            return val;
        }

        /// <summary>
        /// stringをdecimalに変換する
        /// </summary>
        public static decimal ToDecimal(string s)
        {
            decimal val = 0;
            if (s != null && s.Trim().Length > 0)
            {
                // Parsing follows the current culture, so which decimal separator is accepted
                // depends on the thread's culture settings.
                Decimal.TryParse(s, out val);
            }
            return val;
        }

        /// <summary>
        /// stringをfloatに変換する
        /// </summary>
        public static float ToSingle(string s)
        {
            float val = 0;
            if (s != null && s.Trim().Length > 0)
            {
                Single.TryParse(s, out val);
            }
            return val;
        }

        /// <summary>
        /// stringをdoubleに変換する
        /// </summary>
        public static double ToDouble(string s)
        {
            double val = 0;
            if (s != null && s.Trim().Length > 0)
            {
                Double.TryParse(s, out val);
            }
            return val;
        }

        /// <summary>
        /// stringをboolに変換する
        /// </summary>
        public static bool ToBool(string s)
        {
            bool val = false;
            if (s != null && s.Trim().Length > 0)
            {
                // Boolean.TryParse accepts only "True" or "False" in any letter case; "1" or "yes"
                // give false.
                Boolean.TryParse(s, out val);
            }
            return val;
        }

        /// <summary>
        /// stringをDateTime型に変換する
        /// </summary>
        public static DateTime ToDate(string s)
        {
            // A failed or skipped parse returns the default DateTime, which equals
            // DateTime.MinValue.
            DateTime val = new DateTime();

            if (s != null && s.Trim().Length > 0)
            {
                DateTime.TryParse(s, out val);
            }
            return val;
        }


        /// <summary>
        /// byte配列を16進数ストリングに変換する
        /// </summary>
        public static string ToHexText(byte[] values)
        {
            StringBuilder sb = new StringBuilder(values.Length * 2);

            for (int i = 0; i <= values.Length - 1; i++)
            {
                // "X02" writes two uppercase hex digits per byte, e.g. {10, 255} becomes "0AFF";
                // an empty array gives an empty string.
                sb.Append(values[i].ToString("X02"));
            }
            return sb.ToString();
        }

        /// <summary>
        /// 16進数ストリングを配列に変換する
        /// </summary>
        public static byte[] ToBytes(string hexText)
        {
            byte[] values = new byte[0];
            // Text shorter than two characters yields an empty array.
            if (hexText.Length >= 2)
            {
                values = new byte[hexText.Length / 2];
                int ix = 0;
                for (int strIx = 0; strIx <= hexText.Length - 1; strIx += 2)
                {
                    // Each pair of characters is read as one base-16 byte, so "0AFF" gives {0x0A,
                    // 0xFF}, the inverse of ToHexText.
                    values[ix] = Convert.ToByte(hexText.Substring(strIx, 2), 16);
                    ix++;
                }
            }
            return values;
        }

        /// <summary>
        /// stringをColorに変換する
        /// </summary>
        public static System.Drawing.Color ToColor(string s)
        {
            System.Drawing.Color Col = System.Drawing.Color.Empty;
            if (s != null && s.Trim().Length > 0)
            {
                int val = ToInt(s);
                // Zero, including unparsable text, stays Color.Empty; FromArgb(int) reads the
                // value as 0xAARRGGBB, so 255 gives blue with alpha 0.
                if (val != 0)
                {
                    Col = System.Drawing.Color.FromArgb(val);
                }
            }
            return Col;
        }

        /// <summary>
        /// intをColorに変換する
        /// </summary>
        public static System.Drawing.Color ToColor(int colorInt)
        {
            System.Drawing.Color Col = System.Drawing.Color.Empty;
            if (colorInt != 0)
            {
                // Same mapping as the string overload: 0 stays Color.Empty, anything else is read
                // as 0xAARRGGBB.
                Col = System.Drawing.Color.FromArgb(colorInt);
            }
            return Col;
        }

        /// <summary>
        /// stringをVB6のColorに変換する
        /// </summary>
        public static System.Drawing.Color VB6ToColor(string s)
        {
            System.Drawing.Color Col = System.Drawing.Color.Empty;
            if (s != null && s.Trim().Length > 0)
            {
                int val = ToInt(s);
                // Negative values stay Color.Empty; unparsable text becomes 0 through ToInt and
                // therefore maps to black, not Empty.
                if (val >= 0)
                {
                    // The value is read as 0xBBGGRR: 255 formats to "0000FF", giving R=0, G=0,
                    // B=255, and passing them to FromArgb in swapped order yields pure red with
                    // full alpha.
                    string hexStr = val.ToString("X06");
                    // White, 16777215, is turned into black.
                    if (hexStr == "FFFFFF")
                    {
                        hexStr = "000000";
                    }
                    int R = Convert.ToInt32(hexStr.Substring(0, 2), 16);
                    int G = Convert.ToInt32(hexStr.Substring(2, 2), 16);
                    int B = Convert.ToInt32(hexStr.Substring(4, 2), 16);
                    Col = System.Drawing.Color.FromArgb(B, G, R);
                }
            }
            return Col;
        }

        /// <summary>
        /// stringを書式変更;
        /// </summary>
        public static string Format(string s, string formatStr)
        {
            string val = "";
            if (s != null && s.Trim().Length > 0)
            {
                // Non-numeric text is formatted as 0, e.g. Format("abc", "#,0") returns "0"; null
                // or blank input returns an empty string.
                val = ToDecimal(s).ToString(formatStr);
            }
            return val;
        }

        /// <summary>
        /// 配列をストリングに変換する;
        /// </summary>
        public static string ToString(Array values, string separator)
        {
            string val = "";
            for (int i = 0; i <= values.Length - 1; i++)
            {
                // Each element is prefixed with the separator and the leading one is cut off
                // afterwards: {1, 2, 3} with "," builds ",1,2,3" and returns "1,2,3"; an empty
                // array returns "".
                val += separator + values.GetValue(i).ToString();
            }
            if (val.Length != 0)
            {
                val = val.Substring(separator.Length);
            }
            return val;
        }

        /// <summary>
        /// ストリングを整数型の配列に変換する;
        /// </summary>
        public static int[] ToIntArray(string text, string separator)
        {
            int[] values = new int[0];
            // RemoveEmptyEntries drops empty pieces, so "1,,2" gives {1, 2}; entries that fail
            // ToInt become 0, so "1,x" gives {1, 0}.
            string[] buf = text.Split(new string[] { separator }, StringSplitOptions.RemoveEmptyEntries);
            if (buf.Length >= 1)
            {
                values = new int[buf.Length];
                int ix = 0;
                foreach (string s in buf)
                {
                    values[ix] = ConvertValue.ToInt(s);
                    ix++;
                }
            }
            return values;
        }

        /// <summary>
        /// System.Drawing.ColorをHSLに変換する;
        /// </summary>
        public static int ToHSL(System.Drawing.Color color)
        {
            // All math is integer, so each part is truncated before being packed as
            // luminance*65536 + saturation*256 + hue.
            int r = (int)color.R;
            int g = (int)color.G;
            int b = (int)color.B;

            int hue = 0;
            int saturation = 0;
            int difference = 0;
            int maxval = 0;
            int minval = 0;
            int luminance = 0;

            maxval = Math.Max(r, g);
            maxval = Math.Max(maxval, b);

            minval = Math.Min(r, g);
            minval = Math.Min(minval, b);

            luminance = (maxval + minval) / 2;
            difference = maxval - minval;
            // Grays, where max equals min, keep hue and saturation at 0; white therefore gives
            // 255*65536 = 16711680.
            if (difference != 0)
            {
                // Saturation divides by max+min for darker colors and by 510-(max+min) for lighter
                // ones, keeping it within 0..255.
                if (maxval + minval <= 255)
                {
                    saturation = difference * 255 / (maxval + minval);
                }
                else
                {
                    saturation = difference * 255 / (510 - (maxval + minval));
                }

                // Hue in degrees is taken from the dominant channel; red (255,0,0) gives luminance
                // 127, saturation 255 and hue 0, for a result of 8388352.
                if (r == maxval)
                {
                    hue = (g - b) * 60 / difference;
                }
                else if (g == maxval)
                {
                    hue = 120 + (b - r) * 60 / difference;
                }
                else if (b == maxval)
                {
                    hue = 240 + (r - g) * 60 / difference;
                }

                // A negative hue arises when red dominates and blue exceeds green; adding 360
                // brings it into 0..359.
                if (hue < 0)
                {
                    hue += 360;
                }
                // The 0..359 degree hue is rescaled with 256/360 and then masked to 8 bits below.
                hue = hue * 256 / 360;
            }

            // Blue (0,0,255) reaches 240 degrees, rescaled to 61440/360 = 170, so the packed
            // result is 8388352 + 170 = 8388522.
            hue = hue & 255;
            saturation = saturation & 255;

            return ((luminance & 255) * 65536 + saturation * 256 + hue);
        }

        /// <summary>
        /// decimal型の少数以下を四捨五入
        /// </summary>
        public static decimal Round(decimal d, int digits)
        {
            // AwayFromZero turns 2.5 into 3 and -2.5 into -3, unlike the default banker's
            // rounding, which gives 2 and -2.
            return Math.Round(d, digits, MidpointRounding.AwayFromZero);
        }

        /// <summary>
        /// double型の少数以下を四捨五入
        /// </summary>
        public static double Round(double d, int digits)
        {
            // Same rule for doubles, applied to the stored binary value, so a literal that is not
            // exactly representable rounds by that stored value.
            return Math.Round(d, digits, MidpointRounding.AwayFromZero);
        }

        /// <summary>
        /// decimal型の少数以下を切り上げる
        /// </summary>
        public static decimal RoundUp(decimal d, int digits)
        {
            // 10^digits is computed as a double and converted to decimal; 1.231 with 2 digits
            // becomes Ceiling(123.1)/100 = 1.24, and negatives move toward zero, so -1.239 gives
            // -1.23.
            decimal multiplier = Convert.ToDecimal(Math.Pow(10, digits));
            return Math.Ceiling(d * multiplier) / multiplier;
        }

        /// <summary>
        /// double型の少数以下を切り上げる
        /// </summary>
        public static double RoundUp(double d, int digits)
        {
            double multiplier = Math.Pow(10, digits);
            // Same scaling for doubles, where the product may already carry binary rounding before
            // Ceiling is applied.
            return Math.Ceiling(d * multiplier) / multiplier;
        }

        /// <summary>
        /// decimal型の少数以下を切り捨てる
        /// </summary>
        public static decimal RoundDown(decimal d, int digits)
        {
            decimal multiplier = Convert.ToDecimal(Math.Pow(10, digits));
            // Floor moves down the number line: 1.239 with 2 digits gives 1.23, while -1.231 gives
            // -1.24.
            return Math.Floor(d * multiplier) / multiplier;
        }

        /// <summary>
        /// double型の少数以下を切り捨てる
        /// </summary>
        public static double RoundDown(double d, int digits)
        {
            double multiplier = Math.Pow(10, digits);
            return Math.Floor(d * multiplier) / multiplier;
        }
    }
}
