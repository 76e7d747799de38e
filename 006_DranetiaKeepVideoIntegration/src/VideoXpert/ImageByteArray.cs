using System.Net.Http.Headers;

namespace Dranetia.Keep.VideoIntegration.VideoXpert
{
    /// <summary>One image of a multipart snapshot answer: its bytes and the headers of its part.</summary>
    public class ImageByteArray
    {
        public ImageByteArray(byte[] bytes, HttpContentHeaders headers)
        {
            Bytes = bytes;
            Headers = headers;
        }

        public byte[] Bytes { get; }
        public HttpContentHeaders Headers { get; }
    }
}
