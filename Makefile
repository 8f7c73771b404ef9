# make build: the program, its tests and the stand-ins in stubs/.
# make test: builds, then runs every test under Xvfb (settings go to a fresh HOME).
# make start: builds, starts the meter stand-in linked at /dev/ttyUSB0, then the program.
STUBS := $(CURDIR)/stubs/bin
XUNIT := $(or $(NUGET_PACKAGES),$(HOME)/.nuget/packages)/xunit.runner.console/2.9.3/tools/net48/xunit.console.exe
PORT := /dev/ttyUSB0

.PHONY: build test start

build: $(STUBS)/libkernel32.so $(STUBS)/libmodemlines.so
	dotnet build tests

$(STUBS)/libkernel32.so: stubs/kernel32.c
	mkdir -p $(STUBS) && gcc -shared -fPIC -O2 -o $@ $<

$(STUBS)/libmodemlines.so: stubs/modemlines.c
	mkdir -p $(STUBS) && gcc -shared -fPIC -O2 -o $@ $< -ldl

test: build
	cd tests/bin/Debug/net48 && HOME=$$(mktemp -d) LD_LIBRARY_PATH=$(STUBS) \
	  xvfb-run -a env LD_PRELOAD=$(STUBS)/libmodemlines.so mono $(XUNIT) PM1kEEPROMLoader.Tests.dll -parallel none -noshadow

start: build
	mono stubs/bin/Debug/net48/MeterStandin.exe --link $(PORT) --eeprom $(STUBS)/eeprom.bin & meter=$$!; sleep 2; \
	LD_LIBRARY_PATH=$(STUBS) $(if $(DISPLAY),,xvfb-run -a) env LD_PRELOAD=$(STUBS)/libmodemlines.so \
	  mono src/bin/Debug/net48/PM1kEEPROMLoader.exe; \
	kill $$meter; sleep 1; if [ -L $(PORT) ] && [ ! -e $(PORT) ]; then rm $(PORT); fi
