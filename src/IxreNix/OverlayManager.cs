using System.Collections.Generic;

namespace IxreNix
{
    /// <summary>
    /// The icons over the map and the open views. Icons are tapped by turning them inactive; the
    /// screenplay then takes them away and acts. At most one view (data, use or drop) is open.
    /// </summary>
    public class OverlayManager
    {
        private readonly GameCore gameCore;
        public List<Overlay> overlays = new List<Overlay>();
        public bool bViewUse;
        public bool bViewDrop;
        public bool bViewData;

        public OverlayManager(GameCore gameCore)
        {
            this.gameCore = gameCore;
        }

        public void RemoveViews()
        {
            bViewUse = bViewDrop = bViewData = false;
        }

        public void ViewData()
        {
            RemoveViews();
            bViewData = true;
        }

        public void ViewUse()
        {
            RemoveViews();
            bViewUse = true;
        }

        public void ViewDrop()
        {
            RemoveViews();
            bViewDrop = true;
        }

        /// <summary>
        /// A tap on the hero shows the data, use and drop icons, and the settings icon that opens the
        /// world menu.
        /// </summary>
        public void GenerateOverlay()
        {
            Show(OverlayType.data, true);
            Show(OverlayType.use, true);
            Show(OverlayType.drop, true);
            Show(OverlayType.settings, true);
        }

        /// <summary>
        /// The door icon is shown while the hero stands on a map transition.
        /// </summary>
        public void UpdateOverlayDoor()
        {
            Show(OverlayType.door, gameCore.boardManager.map.TransitionTo(gameCore.player.board.worldMapPosition) != -1);
        }

        /// <summary>
        /// The buy icon and the icon for the next item are shown while the hero is in the shop.
        /// </summary>
        public void UpdateOverlayShop()
        {
            bool inShop = gameCore.player.board.Map == (int)MapsNome.Shop;
            Show(OverlayType.buy, inShop);
            Show(OverlayType.right, inShop);
        }

        private void Show(OverlayType type, bool show)
        {
            if (!show)
                overlays.RemoveAll(l => l.type == type);
            else if (!overlays.Exists(l => l.type == type))
                overlays.Add(new Overlay(type));
        }
    }
}
