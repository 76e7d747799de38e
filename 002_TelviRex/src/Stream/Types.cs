/*
 * Enums for zoom, focus, iris and video analytic event types; in each lens enum, Stop is zero.
 */
namespace TelviRex.Stream {
    public enum Zoom { Stop = 0, Out, In };
    public enum Focus { Stop = 0, Far, Near };
    public enum Iris { Stop = 0, Close, Open };
    public enum eVideoAnalyticEventType { CameraSabotage = 0, AdaptiveMotion, Unknown };
}
