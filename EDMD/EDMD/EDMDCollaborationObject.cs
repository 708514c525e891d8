/*
 * Abstract base with no members of its own, sitting between EDMDExtensibleObject and shape types.
 */
using System.Xml.Serialization;

namespace EDMD
{
	public abstract class EDMDCollaborationObject : EDMDExtensibleObject
	{
	}
}
