

/*
 * Foundation-tagged variant whose tx, ty and tz properties read and write the base dx, dy and dz
 * fields, so both sets of names share one stored translation.
 */
namespace EDMD
{
	[EDMDType("foundation", "EDMDTransformation")]
	public class EDMDTransformation5 : EDMDTransformation
	{
		public EDMDTransformation5()
		{
		}

		[EDMDElement("d2")]
		public EDMDLengthProperty tx
		{
			get
			{
				return dx;
			}
			set
			{
				dx = value;
			}
		}

		[EDMDElement("d2")]
		public EDMDLengthProperty ty
		{
			get
			{
				return dy;
			}
			set
			{
				dy = value;
			}
		}

		[EDMDElement("d2")]
		public EDMDLengthProperty tz
		{
			get
			{
				return dz;
			}
			set
			{
				dz = value;
			}
		}
	}
}
