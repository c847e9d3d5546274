// Stand-in for ComponentOne C1Preview: a length with its unit, or "auto", as the
// render objects take it. Text forms: "auto", "12pt", "10px", "1in", "2.5cm", "50%";
// a plain number is in document units (inches); other text ("name.x") is a reference
// to a named object's position. Val() reads its text form, hence IConvertible.
using System;
using System.Globalization;

namespace C1.C1Preview
{
    public enum UnitTypeEnum
    {
        Twips, Point, Pixel, Pica, Mm, Cm, Inch, Em, Ex, Document, Percent
    }

    public class Unit : IConvertible
    {
        private static readonly string[] Suffixes = { "pt", "px", "pc", "mm", "cm", "in", "em", "ex", "%" };
        private static readonly UnitTypeEnum[] SuffixUnits = { UnitTypeEnum.Point, UnitTypeEnum.Pixel,
            UnitTypeEnum.Pica, UnitTypeEnum.Mm, UnitTypeEnum.Cm, UnitTypeEnum.Inch, UnitTypeEnum.Em,
            UnitTypeEnum.Ex, UnitTypeEnum.Percent };

        public Unit() : this("auto") { }

        public Unit(double value, UnitTypeEnum units)
        {
            Value = value;
            Units = units;
        }

        public Unit(string text)
        {
            string s = (text ?? "").Trim().ToLowerInvariant();
            if (s == "auto" || s.Length == 0) { IsAuto = true; return; }
            Units = UnitTypeEnum.Document;
            for (int i = 0; i < Suffixes.Length; i++)
            {
                if (s.EndsWith(Suffixes[i]))
                {
                    Units = SuffixUnits[i];
                    s = s.Substring(0, s.Length - Suffixes[i].Length);
                    break;
                }
            }
            double v;
            if (double.TryParse(s, NumberStyles.Float, CultureInfo.InvariantCulture, out v)) Value = v;
            else { IsAuto = true; Expression = text.Trim(); }
        }

        public static implicit operator Unit(string text) { return new Unit(text); }
        public static implicit operator Unit(double value) { return new Unit(value, UnitTypeEnum.Document); }

        public bool IsAuto { get; private set; }
        public double Value { get; private set; }
        public UnitTypeEnum Units { get; private set; }
        internal string Expression { get; private set; }

        /// <summary>Points; percent of basis; em/ex of the font size; auto gives ifAuto.</summary>
        internal double ToPoints(double basis, double fontSize, double ifAuto)
        {
            if (IsAuto) return ifAuto;
            switch (Units)
            {
                case UnitTypeEnum.Twips: return Value / 20;
                case UnitTypeEnum.Point: return Value;
                case UnitTypeEnum.Pixel: return Value * 0.75;
                case UnitTypeEnum.Pica: return Value * 12;
                case UnitTypeEnum.Mm: return Value * 72 / 25.4;
                case UnitTypeEnum.Cm: return Value * 72 / 2.54;
                case UnitTypeEnum.Em: return Value * fontSize;
                case UnitTypeEnum.Ex: return Value * fontSize / 2;
                case UnitTypeEnum.Percent: return Value * basis / 100;
                default: return Value * 72;
            }
        }

        internal static double Pt(Unit u, double basis, double fontSize, double ifAuto)
        {
            return u == null ? ifAuto : u.ToPoints(basis, fontSize, ifAuto);
        }

        public override string ToString()
        {
            if (Expression != null) return Expression;
            if (IsAuto) return "auto";
            int i = Array.IndexOf(SuffixUnits, Units);
            return Value.ToString(CultureInfo.InvariantCulture) + (i < 0 ? "" : Suffixes[i]);
        }

        TypeCode IConvertible.GetTypeCode() { return TypeCode.String; }
        string IConvertible.ToString(IFormatProvider p) { return ToString(); }
        object IConvertible.ToType(Type t, IFormatProvider p)
        {
            if (t == typeof(string) || t == typeof(object)) return ToString();
            throw new InvalidCastException();
        }
        bool IConvertible.ToBoolean(IFormatProvider p) { throw new InvalidCastException(); }
        byte IConvertible.ToByte(IFormatProvider p) { throw new InvalidCastException(); }
        char IConvertible.ToChar(IFormatProvider p) { throw new InvalidCastException(); }
        DateTime IConvertible.ToDateTime(IFormatProvider p) { throw new InvalidCastException(); }
        decimal IConvertible.ToDecimal(IFormatProvider p) { throw new InvalidCastException(); }
        double IConvertible.ToDouble(IFormatProvider p) { throw new InvalidCastException(); }
        short IConvertible.ToInt16(IFormatProvider p) { throw new InvalidCastException(); }
        int IConvertible.ToInt32(IFormatProvider p) { throw new InvalidCastException(); }
        long IConvertible.ToInt64(IFormatProvider p) { throw new InvalidCastException(); }
        sbyte IConvertible.ToSByte(IFormatProvider p) { throw new InvalidCastException(); }
        float IConvertible.ToSingle(IFormatProvider p) { throw new InvalidCastException(); }
        ushort IConvertible.ToUInt16(IFormatProvider p) { throw new InvalidCastException(); }
        uint IConvertible.ToUInt32(IFormatProvider p) { throw new InvalidCastException(); }
        ulong IConvertible.ToUInt64(IFormatProvider p) { throw new InvalidCastException(); }
    }
}
