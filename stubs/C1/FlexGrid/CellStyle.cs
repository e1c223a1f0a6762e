// Stand-in for ComponentOne C1FlexGrid, written from the project's callers: cell styles and their text form.
using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Globalization;
using System.Linq;
using System.Text;
using System.Windows.Forms;

namespace C1.Win.C1FlexGrid
{
    /// <summary>A set of display/edit attributes. Unset attributes come from the parent style (Normal).</summary>
    public class CellStyle
    {
        internal readonly Dictionary<string, object> Own = new Dictionary<string, object>();
        internal CellStyleCollection Owner;
        internal CellStyle Parent;
        internal bool IsCustom;   // made by StyleNew, private to one row/column/range

        internal CellStyle(CellStyleCollection owner, string name, CellStyle parent) { Owner = owner; Name = name; Parent = parent; }

        public string Name { get; internal set; }
        public override string ToString() => Name;

        internal object Get(string key)
        {
            for (var s = this; s != null; s = s.Parent)
                if (s.Own.TryGetValue(key, out var v)) return v;
            return null;
        }
        internal void Set(string key, object value)
        {
            if (value == null) Own.Remove(key); else Own[key] = value;
            Owner?.Grid?.Invalidate();
        }
        T GetV<T>(string key, T def) { var v = Get(key); return v is T t ? t : def; }

        public Color BackColor { get => GetV("BackColor", SystemColors.Window); set => Set("BackColor", value); }
        public Color ForeColor { get => GetV("ForeColor", SystemColors.WindowText); set => Set("ForeColor", value); }
        public Font Font { get => GetV<Font>("Font", Control.DefaultFont); set => Set("Font", value); }
        public TextAlignEnum TextAlign { get => GetV("TextAlign", TextAlignEnum.GeneralCenter); set => Set("TextAlign", value); }
        public ImageAlignEnum ImageAlign { get => GetV("ImageAlign", ImageAlignEnum.LeftCenter); set => Set("ImageAlign", value); }
        public StringTrimming Trimming { get => GetV("Trimming", StringTrimming.None); set => Set("Trimming", value); }
        public bool WordWrap { get => GetV("WordWrap", false); set => Set("WordWrap", value); }
        public Type DataType { get => GetV<Type>("DataType", null); set => Set("DataType", value); }
        public IDictionary DataMap { get => GetV<IDictionary>("DataMap", null); set => Set("DataMap", value); }
        public string ComboList { get => GetV<string>("ComboList", null); set => Set("ComboList", value); }
        public Control Editor { get => GetV<Control>("Editor", null); set => Set("Editor", value); }
        public string Format { get => GetV<string>("Format", null); set => Set("Format", value); }
        public string EditMask { get => GetV<string>("EditMask", null); set => Set("EditMask", value); }
        public Padding Margins { get => GetV("Margins", new Padding(2, 1, 2, 1)); set => Set("Margins", value); }
        public Image BackgroundImage { get => GetV<Image>("BackgroundImage", null); set => Set("BackgroundImage", value); }
        /// <summary>
        /// In this stub ImageSpacing is a plain auto-property kept outside the Own dictionary, so
        /// Get never finds it on a parent style and BuildString never writes it. In ComponentOne's
        /// CellStyle, an attribute a style leaves unset is taken from its parent style.
        /// </summary>
        public bool ImageSpacing { get; set; }
        public CellBorder Border => new CellBorder(this);

        /// <summary>Removes every attribute this style sets itself.</summary>
        public void Clear() { Own.Clear(); Owner?.Grid?.Invalidate(); }
        /// <summary>Copies the attributes the other style sets itself.</summary>
        public void MergeWith(CellStyle other) { if (other == null) return; foreach (var kv in other.Own) Own[kv.Key] = kv.Value; }

        internal CellStyle Copy(string name)
        {
            var s = new CellStyle(Owner, name, Parent ?? Owner?.Normal);
            foreach (var kv in Own) s.Own[kv.Key] = kv.Value;
            return s;
        }

        /// <summary>"Key:Value;" pairs, the ComponentOne text form.</summary>
        public string BuildString()
        {
            var sb = new StringBuilder();
            foreach (var kv in Own)
            {
                var txt = StyleText.Format(kv.Key, kv.Value);
                if (txt != null) sb.Append(kv.Key).Append(':').Append(txt).Append(';');
            }
            return sb.ToString();
        }
        public void ParseString(string str)
        {
            foreach (var kv in StyleText.SplitPairs(str))
            {
                if (kv.Key == "Border")
                {
                    // "Flat,1,ControlDark,Both": style, width, color, direction
                    var p = kv.Value.Split(',');
                    string[] keys = { "Border.Style", "Border.Width", "Border.Color", "Border.Direction" };
                    for (int i = 0; i < p.Length && i < 4; i++) { var bv = StyleText.Parse(keys[i], p[i]); if (bv != null) Own[keys[i]] = bv; }
                    continue;
                }
                var v = StyleText.Parse(kv.Key, kv.Value);
                if (v != null) Own[kv.Key] = v;
            }
        }

        internal static CellStyle Compose(CellStyle baseStyle, params CellStyle[] over)
        {
            var s = new CellStyle(null, "", baseStyle);
            for (int i = over.Length - 1; i >= 0; i--)
                if (over[i] != null)
                    foreach (var kv in over[i].Own) s.Own[kv.Key] = kv.Value;
            return s;
        }
    }

    /// <summary>Border of a style; it reads and writes the owning style's attributes.</summary>
    public class CellBorder
    {
        readonly CellStyle _s;
        internal CellBorder(CellStyle s) { _s = s; }
        public BorderStyleEnum Style { get => _s.Get("Border.Style") is BorderStyleEnum b ? b : BorderStyleEnum.Flat; set => _s.Set("Border.Style", value); }
        public int Width { get => _s.Get("Border.Width") is int w ? w : 1; set => _s.Set("Border.Width", value); }
        public Color Color { get => _s.Get("Border.Color") is Color c ? c : SystemColors.ControlDark; set => _s.Set("Border.Color", value); }
        public BorderDirEnum Direction { get => _s.Get("Border.Direction") is BorderDirEnum d ? d : BorderDirEnum.Both; set => _s.Set("Border.Direction", value); }
    }

    /// <summary>The named styles of a grid (Normal, Fixed, Highlight, ... and the caller's own).</summary>
    public class CellStyleCollection : IEnumerable<CellStyle>
    {
        internal readonly C1FlexGridBase Grid;
        readonly List<CellStyle> _list = new List<CellStyle>();
        int _customSeq;

        internal CellStyleCollection(C1FlexGridBase grid) { Grid = grid; Reset(); }

        internal void Reset()
        {
            _list.Clear();
            var normal = new CellStyle(this, "Normal", null);
            _list.Add(normal);
            foreach (CellStyleEnum e in Enum.GetValues(typeof(CellStyleEnum)))
                if (e != CellStyleEnum.Normal && e != CellStyleEnum.FirstCustomStyle) _list.Add(new CellStyle(this, e.ToString(), normal));
            Normal.Own["BackColor"] = SystemColors.Window; Normal.Own["ForeColor"] = SystemColors.WindowText;
            Normal.Own["Border.Color"] = SystemColors.ControlDark;
            this["Fixed"].Own["BackColor"] = SystemColors.Control; this["Fixed"].Own["ForeColor"] = SystemColors.ControlText;
            this["Fixed"].Own["TextAlign"] = TextAlignEnum.LeftCenter;
            this["Highlight"].Own["BackColor"] = SystemColors.Highlight; this["Highlight"].Own["ForeColor"] = SystemColors.HighlightText;
            this["Frozen"].Own["BackColor"] = Color.Beige;
            this["EmptyArea"].Own["BackColor"] = SystemColors.AppWorkspace;
            this["GrandTotal"].Own["BackColor"] = Color.Black; this["GrandTotal"].Own["ForeColor"] = Color.White;
            var sub = new[] { Color.DarkGray, Color.Gray, Color.LightGray, Color.LightGray, Color.WhiteSmoke, Color.WhiteSmoke };
            for (int i = 0; i < 6; i++) { this["Subtotal" + i].Own["BackColor"] = sub[i]; this["Subtotal" + i].Own["ForeColor"] = i < 2 ? Color.White : Color.Black; }
        }

        public int Count => _list.Count;
        public CellStyle Normal => this["Normal"];
        public CellStyle Alternate => this["Alternate"];
        public CellStyle Fixed => this["Fixed"];
        public CellStyle Highlight => this["Highlight"];
        public CellStyle Focus => this["Focus"];
        public CellStyle Editor => this["Editor"];
        public CellStyle Frozen => this["Frozen"];
        public CellStyle EmptyArea => this["EmptyArea"];
        public CellStyle NewRow => this["NewRow"];
        public CellStyle Search => this["Search"];

        public CellStyle this[string name] => name == null ? null : _list.FirstOrDefault(s => string.Equals(s.Name, name, StringComparison.OrdinalIgnoreCase));
        public CellStyle this[CellStyleEnum e] => this[e.ToString()];
        public CellStyle this[int index] => _list[index];

        public bool Contains(string name) => this[name] != null;
        public bool Contains(CellStyle style) => _list.Contains(style);

        /// <summary>Adds (or returns the existing) style of that name.</summary>
        public CellStyle Add(string name) => Add(name, (CellStyle)null);
        public CellStyle Add(string name, CellStyle basedOn)
        {
            var s = this[name];
            if (s == null) { s = new CellStyle(this, name, Normal); _list.Add(s); }
            if (basedOn != null) s.MergeWith(basedOn);
            return s;
        }
        public CellStyle Add(string name, string basedOn) => Add(name, this[basedOn]);

        internal CellStyle AddCustom(CellStyle basedOn)
        {
            string name;
            do name = "CustomStyle" + (++_customSeq); while (this[name] != null);
            var s = basedOn != null ? basedOn.Copy(name) : new CellStyle(this, name, Normal);
            s.Owner = this; s.Parent = Normal; s.IsCustom = true;
            _list.Add(s);
            return s;
        }
        internal void AddParsed(CellStyle s) { _list.Add(s); }

        public void Remove(string name) { var s = this[name]; if (s != null && _list.IndexOf(s) > (int)CellStyleEnum.FilterEditor) _list.Remove(s); }
        public void Remove(int index) { if (index > (int)CellStyleEnum.FilterEditor) _list.RemoveAt(index); }
        /// <summary>Removes the caller's styles and resets the built-in ones.</summary>
        public void Clear() { Reset(); Grid?.Invalidate(); }

        public IEnumerator<CellStyle> GetEnumerator() => _list.GetEnumerator();
        IEnumerator IEnumerable.GetEnumerator() => _list.GetEnumerator();

        /// <summary>"Name{Key:Value;}\t..." as designer StyleInfo strings have it.</summary>
        public string BuildString(bool includeEmpty = false)
        {
            var sb = new StringBuilder();
            foreach (var s in _list)
            {
                var body = s.BuildString();
                if (body.Length > 0 || includeEmpty) sb.Append(s.Name).Append('{').Append(body).Append("}\t");
            }
            return sb.ToString();
        }
        public void ParseString(string str)
        {
            if (string.IsNullOrEmpty(str)) return;
            foreach (var part in StyleText.SplitBlocks(str))
            {
                var s = this[part.Key];
                if (s == null)
                {
                    if (part.Key.Length == 0) continue;
                    s = new CellStyle(this, part.Key, Normal); _list.Add(s);
                }
                s.ParseString(part.Value);
            }
            Grid?.Invalidate();
        }
    }

    /// <summary>Reads and writes the "Key:Value;" text of styles (colors, fonts, enums, borders).</summary>
    internal static class StyleText
    {
        /// <summary>Splits "Name{body}\tName{body}" into name/body pairs; quotes inside bodies are respected.</summary>
        public static IEnumerable<KeyValuePair<string, string>> SplitBlocks(string str)
        {
            int i = 0;
            while (i < str.Length)
            {
                int open = str.IndexOf('{', i);
                if (open < 0) yield break;
                string name = str.Substring(i, open - i).Trim('\t', ' ', '\r', '\n');
                int close = FindClose(str, open + 1);
                yield return new KeyValuePair<string, string>(name, str.Substring(open + 1, close - open - 1));
                i = close + 1;
            }
        }
        static int FindClose(string s, int from)
        {
            bool q = false;
            for (int i = from; i < s.Length; i++)
            {
                if (s[i] == '"') q = !q;
                else if (s[i] == '}' && !q) return i;
            }
            return s.Length;
        }
        public static IEnumerable<KeyValuePair<string, string>> SplitPairs(string str)
        {
            if (string.IsNullOrEmpty(str)) yield break;
            var sb = new StringBuilder(); bool q = false; var items = new List<string>();
            foreach (char ch in str)
            {
                if (ch == '"') { q = !q; continue; }
                if (ch == ';' && !q) { items.Add(sb.ToString()); sb.Clear(); continue; }
                sb.Append(ch);
            }
            if (sb.Length > 0) items.Add(sb.ToString());
            foreach (var it in items)
            {
                int k = it.IndexOf(':');
                if (k > 0) yield return new KeyValuePair<string, string>(it.Substring(0, k).Trim(), it.Substring(k + 1));
            }
        }

        public static object Parse(string key, string v)
        {
            try
            {
                switch (key)
                {
                    case "BackColor": case "ForeColor": case "Border.Color": return ParseColor(v);
                    case "Font": return (Font)new FontConverter().ConvertFromInvariantString(v);
                    case "TextAlign": return Enum.Parse(typeof(TextAlignEnum), v.Trim(), true);
                    case "ImageAlign": return Enum.Parse(typeof(ImageAlignEnum), v.Trim(), true);
                    case "Trimming": return Enum.Parse(typeof(StringTrimming), v.Trim(), true);
                    case "WordWrap": return bool.Parse(v.Trim());
                    case "DataType": return string.IsNullOrWhiteSpace(v) ? null : Type.GetType(v.Trim(), false);
                    case "Format": case "ComboList": case "EditMask": return v;
                    case "Margins":
                        var m = v.Split(',').Select(x => int.Parse(x.Trim(), CultureInfo.InvariantCulture)).ToArray();
                        return m.Length == 4 ? new Padding(m[0], m[1], m[2], m[3]) : (object)null;
                    case "Border.Style": return Enum.Parse(typeof(BorderStyleEnum), v.Trim(), true);
                    case "Border.Width": return int.Parse(v.Trim(), CultureInfo.InvariantCulture);
                    case "Border.Direction": return Enum.Parse(typeof(BorderDirEnum), v.Trim(), true);
                }
            }
            catch (Exception) { }
            return null;   // attributes the stand-in does not model (TextEffect, Display, ...) are ignored
        }

        public static Color ParseColor(string v)
        {
            v = v.Trim();
            var parts = v.Split(',');
            if (parts.Length >= 3 && parts.All(x => int.TryParse(x.Trim(), out _)))
            {
                var n = parts.Select(x => int.Parse(x.Trim())).ToArray();
                return n.Length == 4 ? Color.FromArgb(n[0], n[1], n[2], n[3]) : Color.FromArgb(n[0], n[1], n[2]);
            }
            return (Color)new ColorConverter().ConvertFromInvariantString(v);
        }

        public static string Format(string key, object v)
        {
            switch (v)
            {
                case Color c: return c.IsNamedColor ? c.Name : $"{c.A},{c.R},{c.G},{c.B}";
                case Font f: return new FontConverter().ConvertToInvariantString(f);
                case Type t: return t.AssemblyQualifiedName.StartsWith("System.") ? t.FullName : t.AssemblyQualifiedName;
                case Padding m: return $"{m.Left},{m.Top},{m.Right},{m.Bottom}";
                case bool b: return b ? "True" : "False";
                case string s: return "\"" + s + "\"";
                case Enum e: return e.ToString();
                case int i: return i.ToString(CultureInfo.InvariantCulture);
            }
            return null;  // editors, data maps and images do not travel as text
        }

    }
}
