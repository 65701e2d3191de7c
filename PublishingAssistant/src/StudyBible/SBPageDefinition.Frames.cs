// The frame lists 011's study-bible pages read from the page definition (008's SBPageDefinition lacks them).
using System.Collections.Generic;
using System.Linq;

namespace PublishingAssistant.StudyBible
{
	public partial class SBPageDefinition
	{
		/// <summary>The frames that hold the extended notes (\ef): their frame definitions list the ef marker.</summary>
		public string[] EFNoteFrameNames =>
			FrameDefs.Values.Where(f => f.SbfSfms != null && f.SbfSfms.Any(sfm => sfm.SFMName == "ef")).Select(f => f.SbfName).ToArray();

		/// <summary>
		/// The order frames are placed in: the body, then each frame after the frame it is glued or
		/// grows to (frames glued to the page need no other frame), in display order otherwise.
		/// </summary>
		public List<string> FrameAdjustOrder
		{
			get
			{
				var order = new List<string>();
				if (FrameDefs.ContainsKey("body"))
					order.Add("body");
				var remaining = FrameDisplayOrder.Where(n => FrameDefs.ContainsKey(n) && !order.Contains(n))
					.Concat(FrameDefs.Keys.Where(n => !order.Contains(n) && !FrameDisplayOrder.Contains(n))).ToList();
				while (remaining.Count > 0)
				{
					string next = remaining.FirstOrDefault(n => DependsOn(FrameDefs[n]).All(d => order.Contains(d) || !FrameDefs.ContainsKey(d)));
					// A cycle of glued frames: take them in display order.
					next = next ?? remaining[0];
					order.Add(next);
					remaining.Remove(next);
				}
				return order;
			}
		}

		private static IEnumerable<string> DependsOn(SBFrameProperties frame)
		{
			if (frame.GluePosition != GluePositionTypes.GpGlueToPageTop && frame.GluePosition != GluePositionTypes.GpGlueToPageBottom && !string.IsNullOrEmpty(frame.GlueToFrame))
				yield return frame.GlueToFrame;
			if (frame.GrowToFrames != null)
				foreach (var grow in frame.GrowToFrames)
					yield return grow.GrowToFrameName;
		}
	}
}

