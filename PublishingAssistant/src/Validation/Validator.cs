/*
 * Returns pass-or-fail results for geometry checks. A failure carries a message that gives the
 * expected and actual values. ValidationResult defines true/false operators and &, so `a && b`
 * skips b once a has failed. When both run, the messages of failed results are joined with a blank
 * line between them.
 */
using System;
using InDesign;
using PublishingAssistant.Extensions;
using PublishingAssistant.Utilities;
using PublishingAssistant.Geometry;

namespace PublishingAssistant.Validation
{
	public readonly struct ValidationResult
	{
		public bool IsSuccess { get; }
		public string Message { get; }

		private ValidationResult(bool success, string failMessage = "")
		{
			IsSuccess = success;
			Message = failMessage;
		}

		public static ValidationResult Succeeded() => new ValidationResult(true);

		public static ValidationResult Failed(string message) => new ValidationResult(false, message);

		public static ValidationResult FromBool(bool success, string failMessage = "") =>
			success ? Succeeded() : Failed(failMessage);

		public static implicit operator bool(ValidationResult result) => result.IsSuccess;

		public static ValidationResult operator &(ValidationResult r1, ValidationResult r2) => r1.Concat(r2);

		public static bool operator true(ValidationResult r) => r.IsSuccess;

		public static bool operator false(ValidationResult r) => !r.IsSuccess;

		/// <summary>
		/// If this result succeeded, the other result is returned unchanged. Otherwise the result
		/// stays failed, and the other message is appended after two newlines.
		/// </summary>
		public ValidationResult Concat(ValidationResult other) =>
			IsSuccess ? other : FromBool(false, String.Join(Environment.NewLine + Environment.NewLine, Message, other.Message));
	}

	public class Validator
	{
		public static ValidationResult ValidateBounds(Bounds bounds, Bounds reference, double tolerance, string messageIntro)
		{
			// The closeness test and what the tolerance measures belong to Bounds.IsVeryCloseTo.
			if (bounds.IsVeryCloseTo(reference, tolerance:tolerance))
				return ValidationResult.Succeeded();
			return ValidationResult.Failed($"{messageIntro}{Environment.NewLine}Expected: {reference}{Environment.NewLine}Actual: {bounds}");
		}

    public static ValidationResult ValidatePoints(Point point, Point reference, double tolerance, string messageIntro)
    {
      if (point.IsVeryCloseTo(reference, tolerance: tolerance))
        return ValidationResult.Succeeded();
      return ValidationResult.Failed($"{messageIntro}{Environment.NewLine}Expected: {reference}{Environment.NewLine}Actual: {point}");
    }

    /// <summary>
    /// Takes the object's bounds through GetBounds. The extra newline puts a blank line between the
    /// intro and "Expected:".
    /// </summary>
    public static ValidationResult ValidateObjectBounds(object obj, Bounds reference, double tolerance, string messageIntro) => ValidateBounds(obj.GetBounds(), reference, tolerance, messageIntro + Environment.NewLine);
  }
}
