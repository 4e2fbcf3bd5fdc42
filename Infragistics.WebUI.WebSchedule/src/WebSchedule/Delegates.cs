/*
 * Declares the event-handler signatures for schedule events, each taking a sender and a typed
 * argument. The activity adding, deleting and updating handlers share CancelableActivityEventArgs.
 * The added, deleted and updated handlers share ActivityEventArgs.
 */
namespace Infragistics.WebUI.WebSchedule
{
	public delegate void ActiveDayChangedEventHandler(object sender, ActiveDayChangedEventArgs e);
	public delegate void ActiveDayChangingEventHandler(object sender, ActiveDayChangingEventArgs e);
	public delegate void ActiveResourceChangedEventHandler(object sender, ActiveResourceChangedEventArgs e);
	public delegate void ActiveResourceChangingEventHandler(object sender, ActiveResourceChangingEventArgs e);
	public delegate void ActivityAddedEventHandler(object sender, ActivityEventArgs e);
	public delegate void ActivityAddingEventHandler(object sender, CancelableActivityEventArgs e);
	public delegate void ActivityDeletedEventHandler(object sender, ActivityEventArgs e);
	public delegate void ActivityDeletingEventHandler(object sender, CancelableActivityEventArgs e);
	public delegate void ActivityUpdatedEventHandler(object sender, ActivityEventArgs e);
	public delegate void ActivityUpdatingEventHandler(object sender, CancelableActivityEventArgs e);
	public delegate void FrameIntervalChangingEventHandler(object sender, FrameIntervalChangingEventArgs e);
}
