# Makes a data folder (ARGV[0]) the way RPG Maker XP writes it: binary strings, a Table, nested
# classes, MapInfos with its maps (ARGV[1..] their ids).
# "note FILE [INDEX]" prints the note of a file or of its entry.
require_relative 'Rb/rxdata'

if ARGV[0] == 'note'
  data = Marshal.load(File.binread(ARGV[1]))
  data = data[ARGV[2].to_i] if ARGV[2]
  print data.instance_variable_get(:@note)
  exit
end

def make(klass, fields)
  object = klass.allocate
  fields.each { |name, value| object.instance_variable_set("@#{name}", value.is_a?(String) ? value.b : value) }
  object
end

def write(name, data)
  File.binwrite(File.join(ARGV[0], "#{name}.rxdata"), Marshal.dump(data))
end

write('Actors', [nil, make(RPG::Actor, id: 1, name: '阿尔西斯', note: "第一行\r\n第二行"),
                 make(RPG::Actor, id: 2, name: 'Basil', note: 'Basil note')])
write('Tilesets', [nil, make(RPG::Tileset, id: 1, name: 'Town', passages: Table.new("\x01\x00\xff\x7f".b))])
ids = ARGV[1..].map(&:to_i)
write('MapInfos', ids.to_h { |id| [id, make(RPG::MapInfo, name: "Map #{id}", parent_id: 0)] })
ids.each do |id|
  page = make(RPG::Event::Page, condition: make(RPG::Event::Page::Condition, switch1_valid: false),
                                graphic: make(RPG::Event::Page::Graphic, tone: Tone.new("\0" * 32)))
  write(format('Map%03d', id), make(RPG::Map, data: Table.new("\x03\x00\x00\x00".b), note: "map #{id} note",
                                               events: { 1 => make(RPG::Event, id: 1, name: 'EV001', pages: [page]) }))
end
