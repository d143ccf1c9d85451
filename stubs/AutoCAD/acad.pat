; Hatch patterns of the AutoCAD stand-in: SetHatchPattern accepts the names defined here.
*ANSI31, 45 degree lines
45, 0,0, 0,3.175
*AN31C, 45 degree lines in pairs, for concrete
45, 0,0, 0,6.35
45, 1.5875,-1.5875, 0,6.35
