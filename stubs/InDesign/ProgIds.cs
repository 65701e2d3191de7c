// Stand-in for the page-layout host program's COM API: a plain in-memory model, no layout engine.
// One application class per ProgId that the program asks for (IDApplicationVersion.COMName). A class
// takes one ProgId only, and each keeps the short name Application, which the program compares type
// names with; each reports the version of its release.
using System.Runtime.InteropServices;

namespace InDesign.Releases.CS2
{
	/// <summary>
	/// Creating this class starts no host program: it only builds the in-memory model with the
	/// given version, whereas creating the host's real class for this ProgId over COM starts or
	/// connects to the running application.
	/// </summary>
	[ProgId("Indesign.Application.CS2")]
	public class Application : InDesign.Application
	{
		public Application() : base("4.0")
		{
		}
	}
}

namespace InDesign.Releases.CS3
{
	[ProgId("Indesign.Application.CS3")]
	public class Application : InDesign.Application
	{
		public Application() : base("5.0")
		{
		}
	}
}

namespace InDesign.Releases.CS4
{
	[ProgId("Indesign.Application.CS4")]
	public class Application : InDesign.Application
	{
		public Application() : base("6.0")
		{
		}
	}
}

namespace InDesign.Releases.CS5
{
	[ProgId("Indesign.Application.CS5")]
	public class Application : InDesign.Application
	{
		public Application() : base("7.0")
		{
		}
	}
}

namespace InDesign.Releases.CS5J
{
	[ProgId("Indesign.Application.CS5_J")]
	public class Application : InDesign.Application
	{
		public Application() : base("7.0")
		{
			FeatureSet = idFeatureSetOptions.idJapanese;
		}
	}
}

namespace InDesign.Releases.CS55
{
	[ProgId("Indesign.Application.CS5.5")]
	public class Application : InDesign.Application
	{
		public Application() : base("7.5")
		{
		}
	}
}

namespace InDesign.Releases.CS55J
{
	[ProgId("Indesign.Application.CS5.5_J")]
	public class Application : InDesign.Application
	{
		public Application() : base("7.5")
		{
			FeatureSet = idFeatureSetOptions.idJapanese;
		}
	}
}

namespace InDesign.Releases.CS6
{
	[ProgId("Indesign.Application.CS6")]
	public class Application : InDesign.Application
	{
		public Application() : base("8.0")
		{
		}
	}
}

namespace InDesign.Releases.CC
{
	[ProgId("Indesign.Application.CC")]
	public class Application : InDesign.Application
	{
		public Application() : base("9.0")
		{
		}
	}
}

namespace InDesign.Releases.CC2014
{
	[ProgId("Indesign.Application.CC.2014")]
	public class Application : InDesign.Application
	{
		public Application() : base("10.0")
		{
		}
	}
}

namespace InDesign.Releases.CC2015
{
	[ProgId("Indesign.Application.CC.2015")]
	public class Application : InDesign.Application
	{
		public Application() : base("11.0")
		{
		}
	}
}

namespace InDesign.Releases.CC2017
{
	[ProgId("Indesign.Application.CC.2017")]
	public class Application : InDesign.Application
	{
		public Application() : base("12.0")
		{
		}
	}
}

namespace InDesign.Releases.CC2018
{
	[ProgId("Indesign.Application.CC.2018")]
	public class Application : InDesign.Application
	{
		public Application() : base("13.0")
		{
		}
	}
}

namespace InDesign.Releases.CC2019
{
	[ProgId("Indesign.Application.CC.2019")]
	public class Application : InDesign.Application
	{
		public Application() : base("14.0")
		{
		}
	}
}

namespace InDesign.Releases.R2020
{
	[ProgId("Indesign.Application.2020")]
	public class Application : InDesign.Application
	{
		public Application() : base("15.0")
		{
		}
	}
}

namespace InDesign.Releases.R2021
{
	[ProgId("Indesign.Application.2021")]
	public class Application : InDesign.Application
	{
		public Application() : base("16.0")
		{
		}
	}
}

namespace InDesign.Releases.R2022
{
	[ProgId("Indesign.Application.2022")]
	public class Application : InDesign.Application
	{
		public Application() : base("17.0")
		{
		}
	}
}

namespace InDesign.Releases.R2023
{
	[ProgId("Indesign.Application.2023")]
	public class Application : InDesign.Application
	{
		public Application() : base("18.0")
		{
		}
	}
}

namespace InDesign.Releases.R2024
{
	[ProgId("Indesign.Application.2024")]
	public class Application : InDesign.Application
	{
		public Application() : base("19.0")
		{
		}
	}
}

namespace InDesign.Releases.R2025
{
	[ProgId("Indesign.Application.2025")]
	public class Application : InDesign.Application
	{
		public Application() : base("20.0")
		{
		}
	}
}

namespace InDesign.Releases.R2026
{
	[ProgId("Indesign.Application.2026")]
	public class Application : InDesign.Application
	{
		public Application() : base("21.0")
		{
		}
	}
}
