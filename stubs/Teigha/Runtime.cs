// Stand-in for the CAD SDK (Teigha.Runtime and Teigha.Colors), written from the project's callers.
using System;
using System.Collections.Generic;

namespace Teigha.Runtime
{
    /// <summary>Starts the engine; there is nothing to start in this stand-in.</summary>
    public class Services : IDisposable
    {
        public Services() { }
        public void Dispose() { }
    }

    public class DisposableWrapper : IDisposable
    {
        public bool IsDisposed { get; private set; }
        /// <summary>
        /// Dispose(bool) runs at most once and then sets IsDisposed. The SDK wrapper frees the
        /// native object it wraps; this stub holds no native object, and its Dispose(bool) is
        /// empty.
        /// </summary>
        public void Dispose() { if (!IsDisposed) { Dispose(true); IsDisposed = true; } GC.SuppressFinalize(this); }
        protected virtual void Dispose(bool disposing) { }
    }

    public class RXClass
    {
        internal readonly Dictionary<RXClass, RXObject> Extensions = new Dictionary<RXClass, RXObject>();
        public string Name { get; }
        internal RXClass(string name) { Name = name; }
        /// <summary>Registers a protocol extension object for this class.</summary>
        public void AddX(RXClass protocolClass, RXObject extension) { Extensions[protocolClass] = extension; }
        public RXObject DelX(RXClass protocolClass) { Extensions.TryGetValue(protocolClass, out var x); Extensions.Remove(protocolClass); return x; }
    }

    public class RXObject : DisposableWrapper
    {
        private static readonly Dictionary<Type, RXClass> _classes = new Dictionary<Type, RXClass>();
        public static RXClass GetClass(Type type)
        {
            lock (_classes)
            {
                if (!_classes.TryGetValue(type, out var c)) _classes[type] = c = new RXClass(type.Name);
                return c;
            }
        }
        public virtual object Clone() => MemberwiseClone();
    }

    public class RxVariant
    {
        public object Value { get; }
        public RxVariant(object value) { Value = value; }
        public RxVariant(IntPtr value) { Value = value; }
        public RxVariant(bool value) { Value = value; }
        public RxVariant(int value) { Value = value; }
        public RxVariant(string value) { Value = value; }
        public IntPtr IntPtr => Value is IntPtr p ? p : IntPtr.Zero;
        public int Int32 => Convert.ToInt32(Value);
    }

    /// <summary>Named properties of a device: only the names the device knows are accepted.</summary>
    public class Dictionary : RXObject
    {
        private readonly Dictionary<string, RxVariant> _values = new Dictionary<string, RxVariant>();
        internal Action<string, RxVariant> Put;
        internal Dictionary(params string[] keys) { foreach (var k in keys) _values[k] = null; }
        public bool Contains(string key) => _values.ContainsKey(key);
        public void AtPut(string key, RxVariant value)
        {
            if (!Contains(key)) throw new Exception(ErrorStatus.KeyNotFound, key);
            _values[key] = value;
            Put?.Invoke(key, value);
        }
        public RxVariant this[string key] { get => _values.TryGetValue(key, out var v) ? v : null; set => AtPut(key, value); }
    }

    public class DynamicLinker
    {
        internal DynamicLinker() { }
        /// <summary>Applications are built into the stand-in; loading them does nothing.</summary>
        public void LoadApp(string appName, bool loadAsDependency, bool loadAsCommand) { }
        /// <summary>Every graphics module name gives the one System.Drawing renderer.</summary>
        public RXObject LoadModule(string moduleName, bool silent, bool loadAsDependency) => new GraphicsSystem.GsModule(moduleName);
    }

    public static class SystemObjects
    {
        public static DynamicLinker DynamicLinker { get; } = new DynamicLinker();
    }

    public abstract class ProgressMeter : RXObject
    {
        public virtual void SetLimit(int max) { }
        public virtual void MeterProgress() { }
        public virtual void Start() { }
        public virtual void Start(string displayString) { }
        public virtual void Stop() { }
    }

    public enum ErrorStatus { OK = 0, KeyNotFound, InvalidInput, FileNotFound, NotOpenForWrite, WasErased, NullObjectId, InvalidDxfCode, CantOpenFile, NotApplicable }

    public class Exception : System.Exception
    {
        public ErrorStatus ErrorStatus { get; }
        public Exception(ErrorStatus status) : base(status.ToString()) { ErrorStatus = status; }
        public Exception(ErrorStatus status, string message) : base(status + ": " + message) { ErrorStatus = status; }
    }
}

namespace Teigha.Colors
{
    public enum ColorMethod : byte { ByLayer = 192, ByBlock = 193, ByColor = 194, ByAci = 195, ByPen = 196, Foreground = 197, LayerOff = 198, LayerFrozen = 199, None = 200 }

    /// <summary>An entity colour: by layer, by block, an index (1-255) or a true colour.</summary>
    [Serializable]
    public sealed class Color
    {
        public ColorMethod ColorMethod { get; private set; }
        public short ColorIndex { get; private set; }
        private System.Drawing.Color _rgb;
        private Color(ColorMethod method, short index, System.Drawing.Color rgb) { ColorMethod = method; ColorIndex = index; _rgb = rgb; }
        public static Color FromColorIndex(ColorMethod method, short index)
        {
            if (method == ColorMethod.ByLayer || index == 256) return new Color(ColorMethod.ByLayer, 256, System.Drawing.Color.White);
            if (method == ColorMethod.ByBlock || index == 0) return new Color(ColorMethod.ByBlock, 0, System.Drawing.Color.White);
            return new Color(ColorMethod.ByAci, index, AciPalette.ToRgb(index));
        }
        public static Color FromColor(System.Drawing.Color color) => new Color(ColorMethod.ByColor, AciPalette.Nearest(color), System.Drawing.Color.FromArgb(255, color));
        public System.Drawing.Color ColorValue => _rgb;
        public bool IsByLayer => ColorMethod == ColorMethod.ByLayer;
        public bool IsByBlock => ColorMethod == ColorMethod.ByBlock;
        public bool IsByAci => ColorMethod == ColorMethod.ByAci;
        public bool IsByColor => ColorMethod == ColorMethod.ByColor;
        public byte Red => _rgb.R; public byte Green => _rgb.G; public byte Blue => _rgb.B;
        public EntityColor EntityColor => new EntityColor(this);
        public override string ToString() => IsByLayer ? "BYLAYER" : IsByBlock ? "BYBLOCK" : ColorIndex.ToString();
    }

    public struct EntityColor
    {
        private readonly Color _color;
        internal EntityColor(Color color) { _color = color; }
        public bool IsByLayer => _color == null || _color.IsByLayer;
        public bool IsByBlock => _color != null && _color.IsByBlock;
        public bool IsByColor => _color != null && _color.IsByColor;
        public bool IsByAci => _color != null && _color.IsByAci;
        public short ColorIndex => _color?.ColorIndex ?? 256;
    }

    public enum TransparencyMethod { ByLayer = 0, ByBlock = 1, ByAlpha = 2 }

    [Serializable]
    public struct Transparency
    {
        public byte Alpha { get; }
        public TransparencyMethod TransparencyMethod { get; }
        public Transparency(byte alpha) { Alpha = alpha; TransparencyMethod = TransparencyMethod.ByAlpha; }
        public bool IsByAlpha => TransparencyMethod == TransparencyMethod.ByAlpha;
    }

    /// <summary>The 256-entry index colour table, built by rule: 1-9 the basic colours, 10-249 hues in steps of 15 degrees with five shades each in full and half saturation, 250-255 greys.</summary>
    public static class AciPalette
    {
        private static readonly System.Drawing.Color[] _table = Build();
        private static System.Drawing.Color[] Build()
        {
            var t = new System.Drawing.Color[256];
            int[][] basic = { new[] { 0, 0, 0 }, new[] { 255, 0, 0 }, new[] { 255, 255, 0 }, new[] { 0, 255, 0 }, new[] { 0, 255, 255 }, new[] { 0, 0, 255 }, new[] { 255, 0, 255 }, new[] { 255, 255, 255 }, new[] { 128, 128, 128 }, new[] { 192, 192, 192 } };
            for (int i = 0; i < 10; i++) t[i] = System.Drawing.Color.FromArgb(basic[i][0], basic[i][1], basic[i][2]);
            double[] shade = { 1.0, 0.8, 0.6, 0.5, 0.3 };
            for (int i = 10; i < 250; i++)
            {
                double hue = (i - 10) / 10 * 15.0, v = shade[(i % 10) / 2], s = i % 2 == 0 ? 1.0 : 0.5;
                t[i] = FromHsv(hue, s, v);
            }
            int[] grey = { 51, 91, 132, 173, 214, 255 };
            for (int i = 250; i < 256; i++) t[i] = System.Drawing.Color.FromArgb(grey[i - 250], grey[i - 250], grey[i - 250]);
            return t;
        }
        private static System.Drawing.Color FromHsv(double h, double s, double v)
        {
            double c = v * s, x = c * (1 - Math.Abs(h / 60 % 2 - 1)), m = v - c; double r, g, b;
            if (h < 60) { r = c; g = x; b = 0; } else if (h < 120) { r = x; g = c; b = 0; } else if (h < 180) { r = 0; g = c; b = x; }
            else if (h < 240) { r = 0; g = x; b = c; } else if (h < 300) { r = x; g = 0; b = c; } else { r = c; g = 0; b = x; }
            return System.Drawing.Color.FromArgb((int)((r + m) * 255), (int)((g + m) * 255), (int)((b + m) * 255));
        }
        public static System.Drawing.Color ToRgb(int index) => _table[Math.Max(0, Math.Min(255, index))];
        public static short Nearest(System.Drawing.Color c)
        {
            short best = 7; int bestD = int.MaxValue;
            for (short i = 1; i < 256; i++)
            {
                var p = _table[i]; int d = (p.R - c.R) * (p.R - c.R) + (p.G - c.G) * (p.G - c.G) + (p.B - c.B) * (p.B - c.B);
                if (d < bestD) { bestD = d; best = i; }
            }
            return best;
        }
        public static System.Drawing.Color[] Table => (System.Drawing.Color[])_table.Clone();
    }
}
