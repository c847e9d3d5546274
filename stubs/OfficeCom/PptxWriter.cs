// Stand-in for PowerPoint.Application's save: writes the presentation's slides as a .pptx package
// through DocumentFormat.OpenXml - one plain master, layout and theme, and per slide its text
// shapes (title and body as text boxes at their places) and embedded pictures.
using System;
using System.IO;
using System.Linq;
using System.Security;
using System.Text;
using DocumentFormat.OpenXml;
using DocumentFormat.OpenXml.Packaging;

namespace OfficeCom
{
    internal static class PptxWriter
    {
        private const string Ns = "xmlns:a=\"http://schemas.openxmlformats.org/drawingml/2006/main\" xmlns:r=\"http://schemas.openxmlformats.org/officeDocument/2006/relationships\" xmlns:p=\"http://schemas.openxmlformats.org/presentationml/2006/main\"";
        private const string EmptyTree = "<p:spTree><p:nvGrpSpPr><p:cNvPr id=\"1\" name=\"\"/><p:cNvGrpSpPr/><p:nvPr/></p:nvGrpSpPr><p:grpSpPr/>";

        private static void Feed(OpenXmlPart part, string xml)
        {
            using (var ms = new MemoryStream(Encoding.UTF8.GetBytes("<?xml version=\"1.0\" encoding=\"UTF-8\" standalone=\"yes\"?>" + xml))) part.FeedData(ms);
        }

        private static long Emu(float points) { return (long)Math.Round(points * 12700); }

        public static void Write(Presentation pres, string fileName)
        {
            using (var pkg = PresentationDocument.Create(fileName, PresentationDocumentType.Presentation))
            {
                PresentationPart pp = pkg.AddPresentationPart();
                var master = pp.AddNewPart<SlideMasterPart>("rId1");
                var layout = master.AddNewPart<SlideLayoutPart>("rId1");
                layout.AddPart(master, "rId1");
                var theme = master.AddNewPart<ThemePart>("rId2");
                pp.AddPart(theme, "rId2");
                Feed(theme, Theme());
                Feed(master, "<p:sldMaster " + Ns + "><p:cSld>" + EmptyTree + "</p:spTree></p:cSld>"
                    + "<p:clrMap bg1=\"lt1\" tx1=\"dk1\" bg2=\"lt2\" tx2=\"dk2\" accent1=\"accent1\" accent2=\"accent2\" accent3=\"accent3\" accent4=\"accent4\" accent5=\"accent5\" accent6=\"accent6\" hlink=\"hlink\" folHlink=\"folHlink\"/>"
                    + "<p:sldLayoutIdLst><p:sldLayoutId id=\"2147483649\" r:id=\"rId1\"/></p:sldLayoutIdLst></p:sldMaster>");
                Feed(layout, "<p:sldLayout " + Ns + " type=\"blank\"><p:cSld name=\"Blank\">" + EmptyTree + "</p:spTree></p:cSld><p:clrMapOvr><a:masterClrMapping/></p:clrMapOvr></p:sldLayout>");

                var ids = new StringBuilder();
                uint slideId = 256;
                foreach (Slide slide in pres.Slides.Items)
                {
                    var sp = pp.AddNewPart<SlidePart>();
                    sp.AddPart(layout);
                    ids.Append("<p:sldId id=\"").Append(slideId++).Append("\" r:id=\"").Append(pp.GetIdOfPart(sp)).Append("\"/>");
                    var tree = new StringBuilder(EmptyTree);
                    int shapeId = 2;
                    foreach (Shape s in slide.Shapes.Items)
                        tree.Append(s.Image != null ? PictureXml(sp, s, shapeId++) : TextXml(s, shapeId++));
                    Feed(sp, "<p:sld " + Ns + "><p:cSld>" + tree + "</p:spTree></p:cSld><p:clrMapOvr><a:masterClrMapping/></p:clrMapOvr></p:sld>");
                }
                // The slide size is always written as 4:3, 9144000 by 6858000 EMU, in this stub,
                // unlike PowerPoint, which saves the presentation's own page setup size.
                Feed(pp, "<p:presentation " + Ns + "><p:sldMasterIdLst><p:sldMasterId id=\"2147483648\" r:id=\"rId1\"/></p:sldMasterIdLst>"
                    + (ids.Length > 0 ? "<p:sldIdLst>" + ids + "</p:sldIdLst>" : "")
                    + "<p:sldSz cx=\"9144000\" cy=\"6858000\" type=\"screen4x3\"/><p:notesSz cx=\"6858000\" cy=\"9144000\"/></p:presentation>");
            }
        }

        private static string Xfrm(Shape s)
        {
            return "<a:xfrm><a:off x=\"" + Emu(s.Left) + "\" y=\"" + Emu(s.Top) + "\"/><a:ext cx=\"" + Emu(s.Width) + "\" cy=\"" + Emu(s.Height) + "\"/></a:xfrm><a:prstGeom prst=\"rect\"><a:avLst/></a:prstGeom>";
        }

        private static string TextXml(Shape s, int id)
        {
            TextRange tr = s.TextFrame.TextRange;
            string anchor = s.TextFrame.VerticalAnchor == 3 ? "ctr" : s.TextFrame.VerticalAnchor == 4 ? "b" : "t";
            string align = tr.ParagraphFormat.Alignment == 2 ? "ctr" : tr.ParagraphFormat.Alignment == 3 ? "r" : "l";
            var paras = new StringBuilder();
            foreach (string line in (tr.Text ?? "").Split('\r', '\n', '\v'))
            {
                paras.Append("<a:p><a:pPr algn=\"").Append(align).Append("\"/>");
                // In this stub, every line gets the one font name, size and bold flag of the whole
                // text range, and titles become plain text boxes. PowerPoint instead saves each
                // run's own formatting and keeps titles in placeholders.
                if (line.Length > 0)
                    paras.Append("<a:r><a:rPr lang=\"en-US\" sz=\"").Append((int)Math.Round(tr.Font.Size * 100)).Append("\"").Append(tr.Font.Bold != 0 ? " b=\"1\"" : "")
                         .Append("><a:latin typeface=\"").Append(SecurityElement.Escape(tr.Font.Name)).Append("\"/></a:rPr><a:t>").Append(SecurityElement.Escape(line)).Append("</a:t></a:r>");
                paras.Append("</a:p>");
            }
            return "<p:sp><p:nvSpPr><p:cNvPr id=\"" + id + "\" name=\"" + (s.IsTitle ? "Title " : "Text ") + id + "\"/><p:cNvSpPr txBox=\"1\"/><p:nvPr/></p:nvSpPr>"
                + "<p:spPr>" + Xfrm(s) + "<a:noFill/></p:spPr><p:txBody><a:bodyPr wrap=\"square\" anchor=\"" + anchor + "\"><a:normAutofit/></a:bodyPr><a:lstStyle/>" + paras + "</p:txBody></p:sp>";
        }

        private static string PictureXml(SlidePart sp, Shape s, int id)
        {
            // Every picture is stored as a PNG part in this stub, whatever its bytes hold, unlike
            // PowerPoint, which keeps each image in its own format.
            ImagePart img = sp.AddImagePart(ImagePartType.Png);
            using (var ms = new MemoryStream(s.Image)) img.FeedData(ms);
            return "<p:pic><p:nvPicPr><p:cNvPr id=\"" + id + "\" name=\"Picture " + id + "\"/><p:cNvPicPr><a:picLocks noChangeAspect=\"1\"/></p:cNvPicPr><p:nvPr/></p:nvPicPr>"
                + "<p:blipFill><a:blip r:embed=\"" + sp.GetIdOfPart(img) + "\"/><a:stretch><a:fillRect/></a:stretch></p:blipFill><p:spPr>" + Xfrm(s) + "</p:spPr></p:pic>";
        }

        private static string Theme()
        {
            string[] colors = { "dk1:000000", "lt1:FFFFFF", "dk2:1F497D", "lt2:EEECE1", "accent1:4F81BD", "accent2:C0504D", "accent3:9BBB59", "accent4:8064A2", "accent5:4BACC6", "accent6:F79646", "hlink:0000FF", "folHlink:800080" };
            string scheme = string.Concat(colors.Select(c => "<a:" + c.Split(':')[0] + "><a:srgbClr val=\"" + c.Split(':')[1] + "\"/></a:" + c.Split(':')[0] + ">"));
            string fill = "<a:solidFill><a:schemeClr val=\"phClr\"/></a:solidFill>";
            string font = "<a:latin typeface=\"Arial\"/><a:ea typeface=\"\"/><a:cs typeface=\"\"/>";
            Func<string, string> three = x => x + x + x;
            return "<a:theme xmlns:a=\"http://schemas.openxmlformats.org/drawingml/2006/main\" name=\"Plain\"><a:themeElements>"
                + "<a:clrScheme name=\"Plain\">" + scheme + "</a:clrScheme>"
                + "<a:fontScheme name=\"Plain\"><a:majorFont>" + font + "</a:majorFont><a:minorFont>" + font + "</a:minorFont></a:fontScheme>"
                + "<a:fmtScheme name=\"Plain\"><a:fillStyleLst>" + three(fill) + "</a:fillStyleLst>"
                + "<a:lnStyleLst>" + three("<a:ln w=\"9525\">" + fill + "</a:ln>") + "</a:lnStyleLst>"
                + "<a:effectStyleLst>" + three("<a:effectStyle><a:effectLst/></a:effectStyle>") + "</a:effectStyleLst>"
                + "<a:bgFillStyleLst>" + three(fill) + "</a:bgFillStyleLst></a:fmtScheme></a:themeElements></a:theme>";
        }
    }
}
