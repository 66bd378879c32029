using System;

namespace ObroVik.MSO
{
	/// <summary>
	/// Wraps an object that another add-in advises on one of the module's connection points.
	/// </summary>
	internal delegate object ConnectionFactory(object sink);
}
