using System;
using Zenvito.Archiving.Contracts;

namespace Zenvito.Archiving.Storage {

	public class Archive {

		// The kind of a configured stream follows its settings' class.
		public static StreamType GetStreamType(StreamSettings settings) {
			if (settings is VideoStreamSettings) {
				return StreamType.Video;
			} else if (settings is AudioStreamSettings) {
				return StreamType.Audio;
			} else {
				return StreamType.Unknown;
			}
		}
	}
}
