/*
 * Bundles a strain value and an index with two delegates: one that performs an adjustment and
 * returns an AdjustmentResult, and one that reports the current strain.
 */
using System;

namespace PublishingAssistant
{
	public class AdjustmentPossibility
	{
		public double Strain;
		public readonly Func<AdjustmentResult> Adjust;
		public readonly Func<double> CurrentStrain;
		public int Index;

		public AdjustmentPossibility(double strain, int index, Func<AdjustmentResult> adjust, Func<double> currentStrain)
		{
			Strain = strain;
			Adjust = adjust;
			CurrentStrain = currentStrain;
			Index = index;
		}
	}
}
