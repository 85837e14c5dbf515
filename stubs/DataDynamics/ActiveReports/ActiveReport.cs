// Stand-in for DataDynamics ActiveReports 6 (a report renderer, not rebuilt): holds the layout's sections and controls, and Run makes one blank page.
using System;
using System.Collections.Generic;
using System.Linq;
using System.Xml;

namespace DataDynamics.ActiveReports
{
    public class ActiveReport
    {
        public ActiveReport()
        {
            Sections.Add(new Section("Detail"));
        }

        /// <summary>
        /// DataSource is only stored: Run reads no data from it, while ActiveReports fills the
        /// report's sections from its data source.
        /// </summary>
        public object DataSource { get; set; }
        public SectionCollection Sections { get; } = new SectionCollection();
        public Document.Document Document { get; } = new Document.Document();

        /// <summary>Reads the sections and their named controls from an .rpx layout.</summary>
        public void LoadLayout(XmlReader reader)
        {
            var xml = new XmlDocument();
            xml.Load(reader);
            var sections = xml.SelectNodes("//Section");
            if (sections == null || sections.Count == 0) return;
            Sections.Clear();
            foreach (XmlElement s in sections)
            {
                var section = new Section(s.GetAttribute("Name"));
                foreach (XmlElement c in s.SelectNodes("Control"))
                {
                    var name = c.GetAttribute("Name");
                    // Each control keeps only its Name, and a SubReport's Report stays null;
                    // ActiveReports also loads the controls' other properties from the layout.
                    section.Controls.Add(c.GetAttribute("Type").EndsWith("SubReport") ? new SubReport { Name = name } : new ARControl { Name = name });
                }
                Sections.Add(section);
            }
        }

        /// <summary>Nothing is rendered: the document gets one blank page.</summary>
        public void Run()
        {
            Document.Pages.Clear();
            Document.Pages.Add(new Document.Page());
        }
    }

    public class SectionCollection : List<Section>
    {
        public Section this[string name] => this.First(s => string.Equals(s.Name, name, StringComparison.OrdinalIgnoreCase));
    }

    public class Section
    {
        public Section(string name) { Name = name; }
        public string Name { get; }
        public ControlCollection Controls { get; } = new ControlCollection();
        public List<string> Bookmarks { get; } = new List<string>();
        public void AddBookmark(string label) => Bookmarks.Add(label);
    }

    public class ControlCollection : List<ARControl>
    {
        public ARControl this[string name] => this.First(c => string.Equals(c.Name, name, StringComparison.OrdinalIgnoreCase));
    }

    public class ARControl
    {
        public string Name { get; set; } = "";
    }

    public class SubReport : ARControl
    {
        public ActiveReport Report { get; set; }
    }
}

namespace DataDynamics.ActiveReports.Document
{
    public class Document
    {
        public PagesCollection Pages { get; } = new PagesCollection();
    }

    public class PagesCollection : List<Page> { }

    public class Page { }
}
