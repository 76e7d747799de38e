/*
 * Declares the serializable archive source kinds, with zero as Unknown.
 */
using System;

namespace Zenvito.Archiving.Storage {

	[Serializable]
	public enum SourceType {
		Unknown		= 0,
		Recorder	= 1,
	}
}
