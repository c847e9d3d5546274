/*
 * Builds a chart color palette from a binary blob found by name. The blob comes either from a .pal
 * object fetched through Chart.LoadObjectFromDLL or from a byte array in an assembly or resource
 * file, addressed by a '|'-separated name. The blob holds 49 RGB triples followed by named
 * sub-palette records, each giving 16 series indices and 28 element indices into those colors.
 * TryLoad parses the triples and the chosen record into colors, Series and Elem, which
 * GetSeriesColor and GetElementColor then read. Load falls back to the default palette when a name
 * cannot be resolved.
 */
using System;
using System.Drawing;
using System.Globalization;
using System.IO;
using System.Reflection;
using System.Resources;
using System.Text;

namespace DravoTec.WinForms.Internal
{
    public sealed class Palette : IPersistable
    {
        public Palette ()
            : base ()
        {
        }

        public Palette (string sName)
            : base ()
        {
            Load (sName);
        }

        /// <summary>
        /// The User flag is exchanged first so both directions agree on the layout: palettes loaded
        /// from a resource file persist their three tables directly, others persist only their
        /// name. Unless only values are wanted, the name is then rewritten by EncodeColorString and
        /// the palette is reloaded from it, rebuilding colors, Series and Elem.
        /// </summary>
        void IPersistable.Serialize (bool serializeValuesOnly, IPersistBase data)
        {
            data.Serialize ("User", ref User, false);
            if (User) {
                colors = (Color []) data.Serialize ("Colors", colors, null, ObjFlags.Array);
                Series = (byte []) data.Serialize ("Series", Series, null, ObjFlags.Array);
                Elem = (byte []) data.Serialize ("Elem", Elem, null, ObjFlags.Array);
                return;
            }

            data.Serialize ("Name", ref paletteName);
            if (serializeValuesOnly)
                return;
            paletteName = EncodeColorString (paletteName);
            Load (paletteName);
        }

        public string Name {
            get {
                return paletteName;
            }
        }

        public Color GetElementColor (ElementColor elem)
        {
            // Elem entries below 49 index the loaded colors, 242 to 255 select system colors, and
            // anything else (49 to 241) falls back to black.
            byte idx = Elem [(int) elem];
            if (idx < ElementColorCount)
                return colors [idx];

            switch (idx) {
            case 242:
                return ChartUtil.DimColor (32, SystemColors.Highlight);
            case 243:
                return SystemColors.HighlightText;
            case 244:
                return SystemColors.Highlight;
            case 245:
                return SystemColors.ActiveCaptionText;
            case 246:
                return SystemColors.ActiveCaption;
            case 247:
                return SystemColors.ControlDarkDark;
            case 248:
                // In high contrast mode both light control shades collapse to the plain control
                // color.
                if (!ChartUtil.IsHighContrast ())
                    return SystemColors.ControlLightLight;
                return SystemColors.Control;
            case 249:
                if (!ChartUtil.IsHighContrast ())
                    return SystemColors.ControlLight;
                return SystemColors.Control;
            case 250:
                return SystemColors.ControlText;
            case 251:
                return SystemColors.WindowText;
            case 252:
                return SystemColors.ControlDark;
            case 253:
                return SystemColors.Control;
            case 254:
                return SystemColors.Window;
            case 255:
                return Color.Transparent;
            }
            return Color.Black;
        }

        /// <summary>
        /// Retrieves the proper <see cref="Color"/> for the given series.
        /// </summary>
        /// <param name="nSeries">index of the series</param>
        public Color GetSeriesColor (int nSeries)
        {
            if (nSeries < 0)
                return Color.Empty;
            // Series indices wrap every 16, so series 18 uses Series[2], and the byte found there
            // indexes Colors.
            return Colors [Series [nSeries % SeriesColorCount]];
        }

        public Color [] Colors {
            get {
                return colors;
            }
        }

        /// <summary>
        /// Splits the name at its last '.' into a base name and a sub-palette name; for example,
        /// "Default.Warm" tries "Default.pal" with pps "Warm". When that finds nothing, a '|' name
        /// is tried: four parts are assembly, resource base name, resource key and sub-palette.
        /// With two or three parts, or if the assembly key yields nothing, the first part is opened
        /// as a resource file with the second part as key and an optional third as sub-palette, and
        /// User is set. Missing files and non-byte resources leave the result null.
        /// </summary>
        private byte [] LoadPalette (string name, out string pps)
        {
            string assembly;
            byte [] pal;
            ResourceSet rsrc = null;

            string [] pp;
            int st = name.LastIndexOf ('.');
            if (st == -1) {
                pps = null;
                assembly = name;
            } else {
                assembly = name.Substring (0, st);
                pps = name.Substring (st + 1);
            }

            string dll = assembly + ".pal";
            pal = (byte []) Chart.LoadObjectFromDLL (dll, true);
            if (pal != null)
                return pal;

            try {
                pp = name.Split ('|');
                // A name without '|' that found no .pal has no other source, so null is returned.
                if (pp.Length < 2)
                    return pal;
                if (pp.Length == 4) {
                    Assembly asm = Assembly.Load (pp [0]);
                    ResourceManager manager = new ResourceManager (pp [1], asm, null);
                    rsrc = manager.GetResourceSet (CultureInfo.InvariantCulture, true, true);
                    pal = (byte []) ChartUtil.GetResourceObject (rsrc, pp [2], true);
                    pps = pp [3];
                }
                if (pal == null) {
                    if (pp.Length < 3)
                        pps = null;
                    else
                        pps = pp [2];
                    rsrc = new ResourceSet (pp [0]);
                    pal = (byte []) ChartUtil.GetResourceObject (rsrc, pp [1], true);
                    User = true;
                }
                if (rsrc != null)
                    rsrc.Close ();
            }
            catch (FileNotFoundException) {
            }
            catch (InvalidCastException) {
            }

            return pal;
        }

        /// <summary>
        /// A null name means the default, and a name that cannot be loaded also falls back to it.
        /// </summary>
        private void Load (string name)
        {
            if (name == null)
                name = DefaultPaletteName;

            if (!TryLoad (name))
                TryLoad (DefaultPaletteName);
        }

        private bool TryLoad (string name)
        {   
            string pps;
            const int CO = 16;
            int lc, pos;
            // paletteName is assigned before loading, so it reflects the last name tried even when
            // loading fails.
            byte [] data = LoadPalette (paletteName = name, out pps);
            if (data == null)
                return false;
            colors = new Color [ElementColorCount];
            lc = pos = 0;
            // The first 147 bytes are the 49 RGB triples.
            do {
                colors [lc] = Color.FromArgb (data [pos], data [pos + 1], data [pos + 2]);
                pos += 3;
                lc++;
            }
            while (lc < ElementColorCount);

            int datalen = data.Length;
            StringBuilder sbName = new StringBuilder (20);
            // Each record starts with one skipped byte, then a name ended by a '.' that is not
            // followed by a letter (so names may contain dots), then 16 series bytes and 28
            // element bytes. With no sub-palette requested, the first record is taken. Otherwise
            // names are compared case-insensitively, non-matching records are skipped, and running
            // past the end returns false.
            while (true) {
                sbName.Length = 0;
                pos++;
                if (pos > datalen)
                    return false;
                while (pos < datalen) {
                    if (data [pos] == (byte) '.' && (pos + 1 >= datalen || !char.IsLetter ((char) data [pos + 1])))
                        break;
                    sbName.Append ((char) data [pos]);
                    pos++;
                }
                // Steps over the terminating '.'.
                pos++;
                if (pps == null || string.Compare (sbName.ToString (), pps, true, CultureInfo.InvariantCulture) == 0)
                    break;
                pos += SeriesColorCount + FurnaceElementCount;
            }

            Series = new byte [SeriesColorCount];
            lc = 0;
            // CO equals SeriesColorCount, so exactly 16 series bytes are read.
            while (lc < CO) {
                Series [lc] = data [pos];
                lc++;
                pos++;
            }

            Elem = new byte [FurnaceElementCount];
            lc = 0;
            while (lc < FurnaceElementCount) {
                Elem [lc] = data [pos];
                lc++;
                pos++;
            }
            return true;
        }
 
        /// <summary>
        /// Fills palettes with "sName.sub" for the first pos.Length records, writing record cp's
        /// name to palettes[pos[cp]] and skipping records whose pos entry is -1. Unlike TryLoad,
        /// names here end at the first '.'. Nothing is written when the palette cannot be loaded.
        /// </summary>
        public void GetSubPalettes (string sName, string [] palettes, int [] pos)
        {
            string name;
            byte [] data = LoadPalette (sName, out name);
            if (data == null)
                return;
            int datalen = data.Length, dp = ElementColorCount * 3, cp = 0;
            StringBuilder sbPal = new StringBuilder (20);
            while (cp < pos.Length) {
                sbPal.Length = 0;
                dp++;
                while (dp < datalen && data [dp] != (byte) '.') {
                    sbPal.Append ((char) data [dp]);
                    dp++;
                }
                if (pos [cp] != -1)
                    palettes [pos [cp]] = string.Format (CultureInfo.InvariantCulture, "{0}.{1}", sName, sbPal);
                // Skips the '.', the 16 series bytes and the 28 element bytes; the next pass skips
                // the record's leading byte.
                dp += 1 + SeriesColorCount + FurnaceElementCount;
                cp++;
            }
        }

        /// <summary>
        /// Only four-part resource names containing "DravoTec." are changed: their assembly and
        /// resource base name parts go through NameMapper.Map, while the key and sub-palette stay
        /// as given.
        /// </summary>
        static string EncodeColorString (string sPalette)
        {
            if (sPalette == null)
                return null;

            string [] ss = sPalette.Split ('|');

            // if no assembly reference is given to our resources, do nothing
            if (ss.Length != 4)
                return sPalette;

            if (sPalette.IndexOf ("DravoTec.") < 0)
                return sPalette;

            ss [0] = NameMapper.Map (ss [0]);
            ss [1] = NameMapper.Map (ss [1]);
            sPalette = string.Format (CultureInfo.InvariantCulture, "{0}|{1}|{2}|{3}", ss);
            return sPalette;
        }

        internal static bool IsCustomName (string a)
        {
            // The comparison is ordinal and case-sensitive, so "default" counts as custom.
            return (a != DefaultPaletteName);
        }

        /// <summary>
        /// Name of the palette that is considered to be a default.
        /// </summary>
        public const string DefaultPaletteName = "Default";
        private const short SeriesColorCount = 16;
        private const short ElementColorCount = 49;
        private const short FurnaceElementCount = 28;
        /// <summary>
        /// Set when the palette came from a resource file; it decides whether persistence stores
        /// the tables or the name.
        /// </summary>
        private bool User;
 
        private Color [] colors;
         
        /// <summary>
        /// Table of color indices indexed by the position of the given series
        /// </summary>
        private byte [] Series;

        /// <summary>
        /// 28 entries indexed by ElementColor; GetElementColor shows how each byte is read.
        /// </summary>
        private byte [] Elem;

        /// <summary>
        /// Explicit name of the palette.
        /// </summary>
        private string paletteName;
    }
}
