using System.Runtime.CompilerServices;

[assembly: InternalsVisibleTo("DorteRix.Controls.Bars.Tests")]
