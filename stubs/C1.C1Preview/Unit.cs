// Stand-in for ComponentOne C1Preview: a length with its unit, or "auto", as the
// render objects take it. Text forms: "auto", "12pt", "10px", "1in", "2.5cm", "50%".
using System;
using System.Globalization;

namespace C1.C1Preview
{
    public enum UnitTypeEnum
    {
        Twips, Point, Pixel, Pica, Mm, Cm, Inch, Em, Ex, Document, Percent
    }

    public class Unit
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
            Value = double.Parse(s, CultureInfo.InvariantCulture);
        }

        public bool IsAuto { get; private set; }
        public double Value { get; private set; }
        public UnitTypeEnum Units { get; private set; }

        public override string ToString()
        {
            if (IsAuto) return "auto";
            int i = Array.IndexOf(SuffixUnits, Units);
            return Value.ToString(CultureInfo.InvariantCulture) + (i < 0 ? "" : Suffixes[i]);
        }
    }
}
