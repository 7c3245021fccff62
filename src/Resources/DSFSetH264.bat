@echo off
cd /d "%~dp0"
Win7DSFilterTweaker_6_3.exe /h264x86=ffdshow /h264x64=ffdshow
