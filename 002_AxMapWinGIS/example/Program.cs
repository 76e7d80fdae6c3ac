/*
 * Attaches three printing handlers to a new AxMap, then makes mouse-down, select-box and file-drop
 * calls through a multicaster built over that map, so the console shows what each handler
 * receives.
 */
namespace AxMapWinGIS.Example
{
    using System;

    /// <summary>
    /// Plays the MapWinGIS control's part: calls the multicaster as the control would and
    /// prints what the AxMap handlers receive.
    /// </summary>
    public static class Program
    {
        public static void Main()
        {
            AxMap map = new AxMap();
            AxMapEventMulticaster multicaster = new AxMapEventMulticaster(map);

            // The handlers are attached before the calls at the end because AxMap skips an event
            // that has no subscriber at the moment it is raised.
            map.MouseDownEvent += (sender, e) =>
                Console.WriteLine("MouseDownEvent: sender is map = {0}, button = {1}, shift = {2}, x = {3}, y = {4}",
                    sender == map, e.button, e.shift, e.x, e.y);
            map.SelectBoxFinal += (sender, e) =>
                Console.WriteLine("SelectBoxFinal: sender is map = {0}, left = {1}, right = {2}, bottom = {3}, top = {4}",
                    sender == map, e.left, e.right, e.bottom, e.top);
            map.FileDropped += (sender, e) =>
                Console.WriteLine("FileDropped: sender is map = {0}, filename = {1}", sender == map, e.filename);

            multicaster.MouseDown(1, 0, 120, 45);
            multicaster.SelectBoxFinal(10, 200, 180, 20);
            multicaster.FileDropped("/tmp/rilievo.shp");
        }
    }
}
