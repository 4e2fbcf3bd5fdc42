using System;
using GARRATO.GarroNex.BLL;
using Xunit;

namespace GarroNex.Tests.BLL
{
    // Schedule markers, memos and wiki pages.
    [Collection("Database")]
    public class ScheduleMemoWikiTests
    {
        public ScheduleMemoWikiTests(DatabaseFixture db) { db.Use(); }

        [Fact]
        public void ScheduleMarkerSaveFetchDelete()
        {
            ScheduleMarker m = ScheduleMarker.NewItem();
            m.Name = "Holiday";
            m.ScheduleMarkerSourceType = ScheduleMarkerSourceTypes.User;
            m.SourceID = User.AdministratorID;
            m.StartDate = DateTime.Today.AddDays(1);
            m.StopDate = DateTime.Today.AddDays(2);
            m = (ScheduleMarker)m.Save();
            ScheduleMarker f = ScheduleMarker.GetItem(m.ID);
            Assert.Equal("Holiday", f.Name);
            Assert.Equal(DateTime.Today.AddDays(2), f.dtStopDate);
            ScheduleMarker.DeleteItem(m.ID);
            Assert.ThrowsAny<Exception>(() => ScheduleMarker.GetItem(m.ID));
        }

        [Fact]
        public void MemoSaveFetchDelete()
        {
            Memo m = Memo.NewItem();
            m.ToID = User.AdministratorID;
            m.Subject = "Lunch";
            m.Message = "At noon";
            m = (Memo)m.Save();
            Assert.Equal(1, MemoList.GetListForSingleItem(m.ID).Count);
            Memo.DeleteItem(m.ID);
            Assert.Equal(0, MemoList.GetListForSingleItem(m.ID).Count);
        }

        [Fact]
        public void MemoFromADeletedUserStillShowsItsSender()
        {
            User u = User.NewItem();
            u.FirstName = "Gone";
            u.LastName = "Sender";
            u.Initials = "GS";
            u.Login = "g" + Guid.NewGuid().ToString("N").Substring(0, 8);
            u.Password = "secret";
            u.MemberOfGroup = new Guid("{FF0DE42A-0EA0-429B-9643-64355703E8D1}");
            u = (User)u.Save();
            Memo m = Memo.NewItem();
            m.ToID = User.AdministratorID;
            m.FromID = u.ID;
            m.Subject = "Bye";
            m = (Memo)m.Save();
            User.DeleteItem(u.ID);
            MemoFetcher f = MemoFetcher.GetItem(m.ID, User.CurrentUserLanguage);
            Assert.Equal("-", f.From);
            Assert.Contains("Bye", f.ShortHeader);
        }

        [Fact]
        public void WikiPageOfAClientSaveFetchDelete()
        {
            Client c = WorkorderTests.NewClient();
            WikiPage w = WikiPage.GetItem(new TypeAndID(RootObjectTypes.Client, c.ID));
            w.SetContent("<p>Gate code 1234</p>");
            w = (WikiPage)w.Save();
            Assert.True(WikiPage.HasWiki(c.ID));
            Assert.Contains("Gate code 1234", WikiPage.GetItem(w.ID).GetContentAsString);
            WikiPage.DeleteItem(w.ID);
            Assert.False(WikiPage.HasWiki(c.ID));
        }
    }
}
