/*
 * Declares the serializable stream kinds; zero is Unknown, which is returned for out-of-range
 * stream indexes.
 */
using System;

namespace Zenvito.Archiving.Storage {

	[Serializable]
	public enum StreamType {
		Unknown		= 0,
		Video		= 1,
		Audio		= 2,
	}
}
